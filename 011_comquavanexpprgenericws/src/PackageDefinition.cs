/*
 * Describes a package by its PackageIdentifier, an alias, a version and two PackageIdentifier
 * arrays for use names and use scopes. The five-argument constructor takes the identifier first,
 * then alias, version, use names and use scopes, and stores each reference as given. The
 * parameterless constructor leaves every field null. getPackagesDefinition in the service base
 * hands these back through a PackageDefinitionArrayHolder.
 */
using System;
using com.quavanex.pprgenericws;
namespace com.quavanex.pprgenericws
{
	
	[System.Runtime.InteropServices.Guid("16bfb80e-ecf0-4a36-b949-cbf4d5deb187")]
	public class PackageDefinition
	{
		private string _Alias;
		private PackageIdentifier _Identifier;
		private PackageIdentifier[] _UseNames;
		private PackageIdentifier[] _UseScopes;
		private string _Version;
		
		public PackageDefinition()
		{
		}
		
		public PackageDefinition(PackageIdentifier iPkId, string iAliasName, string iVersion, PackageIdentifier[] iUseNames, PackageIdentifier[] iUseScopes)
		{
			_Identifier = iPkId;
			_Alias = iAliasName;
			_Version = iVersion;
			// Arrays are kept by reference, so a caller changing its array after construction
			// changes what getUseNames and getUseScopes return.
			_UseNames = iUseNames;
			_UseScopes = iUseScopes;
		}
		
		public virtual string getAlias()
		{
			return _Alias;
		}
		
		public virtual void  setAlias(string iValue)
		{
			_Alias = iValue;
		}
		
		public virtual PackageIdentifier getIdentifier()
		{
			return _Identifier;
		}
		
		public virtual void  setIdentifier(PackageIdentifier iValue)
		{
			_Identifier = iValue;
		}
		
		public virtual PackageIdentifier[] getUseNames()
		{
			return _UseNames;
		}
		
		public virtual void  setUseNames(PackageIdentifier[] iValue)
		{
			_UseNames = iValue;
		}
		
		public virtual PackageIdentifier[] getUseScopes()
		{
			return _UseScopes;
		}
		
		public virtual void  setUseScopes(PackageIdentifier[] iValue)
		{
			_UseScopes = iValue;
		}
		
		public virtual string getVersion()
		{
			return _Version;
		}
		
		public virtual void  setVersion(string iValue)
		{
			_Version = iValue;
		}
	}
}
