/*
 * Names a package by a string name and a byte ID, with a comment that only setComment fills, since
 * neither constructor takes one. Instances fill a PackageDefinition's identifier, use-name and
 * use-scope fields and form the filter array of getClassesShortDefinition.
 */
using System;
using com.quavanex.pprgenericws;
namespace com.quavanex.pprgenericws
{
	
	[System.Runtime.InteropServices.Guid("44c131a6-b7e9-4147-8c19-cd33a5535a31")]
	public class PackageIdentifier
	{
		private string _Comment;
		private sbyte[] _ID;
		private string _Name;
		
		public PackageIdentifier()
		{
		}
		
		public PackageIdentifier(string iPackageName, sbyte[] iPackageID)
		{
			_Name = iPackageName;
			_ID = iPackageID;
		}
		
		public virtual string getComment()
		{
			return _Comment;
		}
		
		public virtual void  setComment(string iValue)
		{
			_Comment = iValue;
		}
		
		public virtual sbyte[] getID()
		{
			return _ID;
		}
		
		public virtual void  setID(sbyte[] iValue)
		{
			_ID = iValue;
		}
		
		public virtual string getName()
		{
			return _Name;
		}
		public virtual void  setName(string iValue)
		{
			_Name = iValue;
		}
	}
}
