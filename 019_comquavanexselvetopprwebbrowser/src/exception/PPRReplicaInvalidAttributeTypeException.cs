/*
 * Signals an invalid attribute type with code 1108; the string overload passes its argument
 * through unchanged as the whole message, without prefix.
 */
using System;

namespace com.quavanex.selveto.pprwebbrowser.exception
{
	public class PPRReplicaInvalidAttributeTypeException : PPRReplicaException
	{
		
		private const long serialVersionUID = 3257002155280971064L;
		
		public PPRReplicaInvalidAttributeTypeException() : base(1108, "PPRReplicaInvalidAttributeTypeException")
		{
		}
		public PPRReplicaInvalidAttributeTypeException(System.String type) : base(1108, type)
		{
		}
	}
}
