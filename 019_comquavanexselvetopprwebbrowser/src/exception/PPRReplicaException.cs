/*
 * Intermediate base for the replica exceptions; its no-argument and message-only constructors go
 * through the base message constructor, so the code stays 0.
 */
using System;

namespace com.quavanex.selveto.pprwebbrowser.exception
{
	public class PPRReplicaException : PPRException
	{
		
		private const long serialVersionUID = 3257002155280971064L;
		
		public PPRReplicaException() : base("PPRReplicaException")
		{
		}
		public PPRReplicaException(System.String message) : base(message)
		{
		}
		public PPRReplicaException(int code, System.String message) : base(code, message)
		{
		}
	}
}
