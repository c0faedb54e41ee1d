/*
 * Runs a report processor as a batch ODT job. It turns the trailing "name=value" arguments into a
 * Hashtable and creates the named processor class by reflection, passing the session and that
 * table. It then streams the report into a file in the ODT output directory. Errors from creating
 * the processor, opening the file or writing the report are traced and give RC_INTERNAL_ERROR.
 */
namespace com.quavanex.catjsystem.catjsyreporting {
	public class CATBatchReporting : com.quavanex.catjsystem.catjsyodt.CATIOdt {
		public CATBatchReporting() {
		}

		// args: report processor class (a CATIReportingProcessor), output file in the ODT output
		// directory, then "name=value" report parameters
		public virtual int runOdt(com.quavanex.catjsystem.catjsyodt.CATIOdtSupport iSupport, string[] args) {
			if (args.Length < 2) {
				iSupport.printTrace("Usage: CATBatchReporting <processor class> <output file> [name=value ...]");
				return com.quavanex.catjsystem.catjsyodt.CATIOdt_Fields.RC_MISSING_ARG;
			}
			java.util.Hashtable parameters = new java.util.Hashtable();
			for (int i = 2; i < args.Length; i++) {
				int eq = args[i].IndexOf('=');
				// An argument with no '=', or one that starts with '=', is skipped. Only the first
				// '=' splits, so "a=b=c" maps a to "b=c", and a repeated name keeps its last
				// value.
				if (eq > 0)
					parameters.put(args[i].Substring(0, eq), args[i].Substring(eq + 1));
			}
			try {
				// The class needs a public constructor taking (CATSession, Hashtable). Activator
				// wraps errors thrown by that constructor in TargetInvocationException, which the
				// catch below unwraps before tracing.
				CATIReportingProcessor processor = (CATIReportingProcessor) System.Activator.CreateInstance(java.lang.Class.ToType(java.lang.Class.forName(args[0])), new object[] { iSupport.getSession(), parameters });
				java.io.OutputStream output = iSupport.writeOdtOutFile(args[1]);
				// A null stream is reported as a missing argument, not as an internal error.
				if (output == null)
					return com.quavanex.catjsystem.catjsyodt.CATIOdt_Fields.RC_MISSING_ARG;
				try {
					processor.makeReport(output);
				}
				finally {
					// The file is closed even when makeReport throws, and that exception still
					// reaches the outer catch.
					output.close();
				}
			}
			catch (System.Exception e) {
				iSupport.printStack("Report " + args[0] + " failed", com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e is System.Reflection.TargetInvocationException ? e.InnerException : e));
				return com.quavanex.catjsystem.catjsyodt.CATIOdt_Fields.RC_INTERNAL_ERROR;
			}
			return com.quavanex.catjsystem.catjsyodt.CATIOdt_Fields.RC_OK;
		}
	}
}
