/*
 * Defines the two shared class kinds, Class and Extension, as instances of a sealed class with a
 * private constructor, so kinds compare by reference. Each carries one string that serves as both
 * its display text and its XSD form.
 */
using System;
using com.quavanex.pprgenericws.pprreplica;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
namespace com.quavanex.pprgenericws.pprreplica
{
	public sealed class ClassType
	{
		public static readonly ClassType Class;
		public static readonly ClassType Extension;
		private static ClassType[] _types;
		private System.String type;
		private ClassType(System.String type) {
			this.type = type;
		}
		public override System.String ToString() {
			return type;
		}
		public System.String getXsdType() {
			return type;
		}
		[JavaFlags(12)]
		public static ClassType getClassTypeFromXsd(System.String xsd) {
			for (int i = 0; i < _types.Length; i++)
				if (StringImpl.equals(_types[i].type, xsd))
					return _types[i];
			return null;
		}
		[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[JavaFlags(4227077)]
		public System.Object MemberwiseClone() {
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
	}
}
