/*
 * Signals an invalid attribute value with code 1110, shared with attribute-not-found, so the code
 * alone cannot tell them apart.
 */
using System;

namespace com.quavanex.selveto.pprwebbrowser.exception
{
	public class PPRReplicaInvalidAttributeValueException : PPRReplicaException
	{
		
		private const long serialVersionUID = 3257002155280971064L;
		
		public PPRReplicaInvalidAttributeValueException() : base(1110, "PPRReplicaInvalidAttributeValueException")
		{
		}
		public PPRReplicaInvalidAttributeValueException(System.String name) : base(1110, name)
		{
		}
	}
}
