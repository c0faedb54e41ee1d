/*
 * Signals an invalid start object with code 1116; the string overload uses its argument unchanged
 * as the entire message text.
 */
using System;

namespace com.quavanex.selveto.pprwebbrowser.exception
{
	public class PPRReplicaInvalidStartObjectException : PPRReplicaException
	{
		
		private const long serialVersionUID = 3257002155280971064L;
		
		public PPRReplicaInvalidStartObjectException() : base(1116, "PPRReplicaInvalidStartObjectException")
		{
		}
		public PPRReplicaInvalidStartObjectException(System.String name) : base(1116, name)
		{
		}
	}
}
