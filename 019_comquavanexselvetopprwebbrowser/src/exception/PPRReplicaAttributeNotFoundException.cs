/*
 * Signals a missing attribute with code 1110, which invalid-value and multiple-instances also use;
 * the name overload yields "Attribute not found: " plus the name.
 */
using System;

namespace com.quavanex.selveto.pprwebbrowser.exception
{
	public class PPRReplicaAttributeNotFoundException : PPRReplicaException
	{
		
		private const long serialVersionUID = 3257002155280971064L;
		
		public PPRReplicaAttributeNotFoundException() : base(1110, "PPRReplicaAttributeNotFoundException")
		{
		}
		public PPRReplicaAttributeNotFoundException(System.String name) : base(1110, "Attribute not found: " + name)
		{
		}
	}
}
