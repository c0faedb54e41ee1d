/*
 * Serves reports over HTTP. The path after the servlet names a processor class, the request
 * parameters become its Hashtable, and the processor is built by reflection with the session. On
 * success the response carries the processor's MIME type and its report body. If the class cannot
 * be created, the response gets a 404 and a plain error text instead.
 */
namespace com.quavanex.catjsystem.catjsyreporting {
	using CATIMonitor = com.quavanex.catjsystem.catjsymonitor.CATIMonitor;

	public class CATReportingServlet : CATServlet {
		private static CATIMonitor _trace = com.quavanex.catjsystem.catjsymonitor.CATMonitorManager.get("CATReportingServlet");
		
		public CATReportingServlet() {
		}

		// GET|POST <servlet>/<processor class>?name=value...: the report of that
		// CATIReportingProcessor for the session and the request's parameters, or an error text
		public override void request(string pathInfo, CATSession iSession, CATServletRequest iRequest) {
			// A null path becomes an empty class name rather than a null reference.
			string className = pathInfo == null ? "" : pathInfo.TrimStart('/');
			java.util.Hashtable parameters = new java.util.Hashtable();
			for (java.util.Enumeration e = iRequest.getParameterNames(); e.hasMoreElements(); ) {
				string name = (string) e.nextElement();
				parameters.put(name, iRequest.getParameter(name));
			}
			CATIReportingProcessor processor;
			try {
				processor = (CATIReportingProcessor) System.Activator.CreateInstance(java.lang.Class.ToType(java.lang.Class.forName(className)), new object[] { iSession, parameters });
			}
			catch (System.Exception e) {
				if (_trace.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
					_trace.traceException("CATReportingServlet.request", com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));
				iRequest.sendError(404, "No report processor " + className);
				writeError(iRequest, "No report processor " + className);
				return;
			}
			// Only creation failures are caught. Exceptions from getReportMIMEType or makeReport
			// propagate to the caller of request.
			iRequest.setContentType(processor.getReportMIMEType());
			processor.makeReport(iRequest.getOutput());
			iRequest.getOutput().close();
		}
		
		/// <summary>
		/// Writes the message as the response body, then flushes and closes the output, so nothing
		/// can be written after it.
		/// </summary>
		private void writeError(CATServletRequest iRequest, string iMessage) {
			java.io.OutputStream output = iRequest.getOutput();
			sbyte[] messageResponse = com.ms.vjsharp.lang.StringImpl.getBytes(iMessage);
			output.write(messageResponse);
			output.flush();
			output.close();
		}
	}
}
