/*
 * Signals a model without instances; neither constructor passes a code, so getCode returns 0, and
 * name X gives "Model X has no instances."
 */
using System;

namespace com.quavanex.selveto.pprwebbrowser.exception
{
	public class PPRReplicaNoInstancesException : PPRReplicaException
	{
		
		private const long serialVersionUID = 3257002155280971064L;
		
		public PPRReplicaNoInstancesException() : base("PPRReplicaNoInstancesException")
		{
		}
		public PPRReplicaNoInstancesException(System.String name) : base("Model " + name + " has no instances.")
		{
		}
	}
}
