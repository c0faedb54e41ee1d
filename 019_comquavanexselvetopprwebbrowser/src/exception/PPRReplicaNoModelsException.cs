/*
 * Signals that no models exist, carrying the fixed type-name message and leaving the code at 0.
 */
namespace com.quavanex.selveto.pprwebbrowser.exception
{
	public class PPRReplicaNoModelsException : PPRReplicaException
	{
		
		private const long serialVersionUID = 3257002155280971064L;
		
		public PPRReplicaNoModelsException() : base("PPRReplicaNoModelsException")
		{
		}
	}
}
