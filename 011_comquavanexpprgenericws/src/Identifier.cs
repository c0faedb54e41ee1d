/*
 * Pairs an object's byte identifier with a location string. The two-argument constructor sets
 * both, the empty one leaves both null, and the getters return the stored references unchanged. It
 * is the object key taken by the delete, get, expand and document calls of the service base.
 */
using System;
using com.quavanex.pprgenericws;
namespace com.quavanex.pprgenericws
{
	
	[System.Runtime.InteropServices.Guid("347085e0-a93d-4aa6-8a33-99a467356675")]
	public class Identifier
	{
		private sbyte[] _Identifier;
		private string _Location;
		
		public Identifier()
		{
		}
		
		public Identifier(sbyte[] inputID, string inputLocation)
		{
			_Identifier = inputID;
			_Location = inputLocation;
		}
		
		public virtual sbyte[] getIdentifier()
		{
			return _Identifier;
		}
		
		public virtual void  setIdentifier(sbyte[] iValue)
		{
			_Identifier = iValue;
		}
		
		public virtual string getLocation()
		{
			return _Location;
		}
		
		public virtual void  setLocation(string iValue)
		{
			_Location = iValue;
		}
	}
}
