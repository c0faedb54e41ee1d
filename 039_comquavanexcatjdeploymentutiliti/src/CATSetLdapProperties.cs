/*
 * Declares an empty class with only a default constructor, a string form from
 * ObjectImpl.jloToString, and a clone that calls ObjectImpl.clone before the shallow copy.
 */
namespace com.quavanex.catjdeploymentutilities.catjdearchive
{
	
	
	using com.ms.vjsharp.cor;
	using System;
	
	using com.ms.vjsharp.lang;
	
	public class CATSetLdapProperties
	{
		public CATSetLdapProperties() : base()
		{
		}
		[JavaFlags(0x408001)]
		public override System.String ToString()
		{
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
		[JavaFlags(0x408005), JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		public virtual System.Object  MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
	}
}
