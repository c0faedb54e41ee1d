/*
 * Base for report processors: it keeps the session and parameter table given at construction and
 * leaves the MIME type and report writing to subclasses.
 */
namespace com.quavanex.catjsystem.catjsyreporting {
	using CATSession = com.quavanex.catjsystem.CATSession;
	using Hashtable = java.util.Hashtable;

	public abstract class CATIReportingProcessor {
		private CATSession _session;
		private Hashtable _parameters;

		public abstract string getReportMIMEType() ;

		/// <summary>
		/// Both callers close the stream after this returns.
		/// </summary>
		public abstract void makeReport(java.io.OutputStream iOutput) ;

		public CATIReportingProcessor( CATSession iSession, Hashtable  iParameters) {
			_session = iSession;
			_parameters = iParameters;
		}

		public CATSession getSession() {
			return _session;
		}

		public Hashtable getParameters() {
			return _parameters;
		}
	}
}
