/*
 * Signals a missing instance with code 1114; the name overload builds the message as "Instance not
 * found: " followed by that name.
 */
using System;

namespace com.quavanex.selveto.pprwebbrowser.exception
{
	public class PPRReplicaInstanceNotFoundException : PPRReplicaException
	{
		
		private const long serialVersionUID = 3257002155280971064L;
		
		public PPRReplicaInstanceNotFoundException() : base(1114, "PPRReplicaInstanceNotFoundException")
		{
		}
		public PPRReplicaInstanceNotFoundException(System.String name) : base(1114, "Instance not found: " + name)
		{
		}
	}
}
