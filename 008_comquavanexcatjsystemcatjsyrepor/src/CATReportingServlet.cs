namespace com.quavanex.catjsystem.catjsyreporting {
	using CATIMonitor = com.quavanex.catjsystem.catjsymonitor.CATIMonitor;

	public class CATReportingServlet : CATServlet {
		private static CATIMonitor _trace;
		
		public CATReportingServlet() {
		}
		
		/// <summary>
		/// Writes the message bytes as the whole response, then closes the output, so nothing more
		/// can be written after it.
		/// </summary>
		private void writeError(CATServletRequest iRequest, string iMessage) {
			java.io.OutputStream out_Renamed = iRequest.getOutput();
			byte[] messageResponse = com.ms.vjsharp.lang.StringImpl.getBytes(iMessage);
			out_Renamed.write(messageResponse);
			out_Renamed.flush();
			out_Renamed.close();
		}
	}
}
