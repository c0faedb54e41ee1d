/*
 * Signals a missing model with code 1100; passing name X yields the message "Model not found: X"
 * through the base constructor.
 */
using System;

namespace com.quavanex.selveto.pprwebbrowser.exception
{
	public class PPRReplicaModelNotFoundException : PPRReplicaException
	{
		
		private const long serialVersionUID = 3257002155280971064L;
		
		public PPRReplicaModelNotFoundException() : base(1100, "PPRReplicaModelNotFoundException")
		{
		}
		public PPRReplicaModelNotFoundException(System.String name) : base(1100, "Model not found: " + name)
		{
		}
	}
}
