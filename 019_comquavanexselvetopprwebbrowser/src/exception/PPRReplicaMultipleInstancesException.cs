/*
 * Signals multiple instances with code 1110, shared with other replica exceptions; the string
 * argument becomes the full message, unprefixed.
 */
using System;

namespace com.quavanex.selveto.pprwebbrowser.exception
{
	public class PPRReplicaMultipleInstancesException : PPRReplicaException
	{
		
		private const long serialVersionUID = 3257002155280971064L;
		
		public PPRReplicaMultipleInstancesException() : base(1110, "PPRReplicaMultipleInstancesException")
		{
		}
		public PPRReplicaMultipleInstancesException(System.String name) : base(1110, name)
		{
		}
	}
}
