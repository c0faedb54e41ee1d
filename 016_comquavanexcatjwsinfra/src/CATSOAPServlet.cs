namespace com.quavanex.catjwsinfra
{
	using CATServlet = com.quavanex.catjsystem.CATServlet;
	using CATServletRequest = com.quavanex.catjsystem.CATServletRequest;
	using CATSession = com.quavanex.catjsystem.CATSession;
	using CATIMonitor = com.quavanex.catjsystem.catjsymonitor.CATIMonitor;
	using CATMonitorMgr = com.quavanex.catjsystem.catjsymonitor.CATMonitorMgr;

	/// <summary>
	/// <b>Role</b>: Servlet that receives web service request and calls user service.
	/// This servlet handles 'application/soap+xml' media type, the present 
	/// version does not handle other SOAP encoding like 'application/xml' with 
	/// double actor element extension as defined in WSDL 1.1.
	/// 
	/// The request is a HTTP POST to URL following the syntax :
	/// http://host:port/contextPath/servicerouter?service=the_service_id
	/// The request content-body contains the SOAP XML enveloppe.
	/// 
	/// The servlet retrieves the web service by using its service id which is given
	/// through 'service' parameter. The servlet determines the service type : DS or CAA.
	/// 
	/// It forwards the request depending of web service type to the CAA
	/// or DS transport.
	/// </summary>
	public partial class CATSOAPServlet : CATServlet
	{

		/// <summary>
		/// <b>Role</b>:Handles the web service request. </summary>
		/// <param name="iPathInfo"> extra path information of the request URL </param>
		/// <param name="iSession"> CATIA session object </param>
		/// <param name="iRequest"> request object </param>
		/// <exception cref="IOException"> when an I/O exception of some sort has occurred </exception>
		/// <seealso cref= CATServlet#request(String, CATSession, CATServletRequest)  </seealso>
		public override void request(string iPathInfo, CATSession iSession, CATServletRequest iRequest)
		{
			// A null method is treated like any non-POST request and gets the GET notice.
			string requestMethod = iRequest.getMethod();

			// The comparison is case-sensitive, so "post" in lower case is answered as a GET.
			if (requestMethod != null && requestMethod.CompareTo("POST") == 0)
			{
				// Handles HTTP POST requests

				requestPost(iPathInfo, iSession, iRequest);
			}
			else
			{
				// Handles any others HTTP requests

				requestGet(iPathInfo, iSession, iRequest);
			}
		}

		/// <summary>
		/// <b>Role</b>:Handles the GET method. </summary>
		/// <param name="iPathInfo"> extra path information of the request URL </param>
		/// <param name="iSession"> CATIA session object </param>
		/// <param name="iRequest"> request object </param>	
		/// <exception cref="IOException"> when an I/O exception of some sort has occurred </exception>
		public virtual void requestGet(string iPathInfo, CATSession iSession, CATServletRequest iRequest)
		{
			// The content type must be set before anything is written to the output.
			iRequest.setContentType("text/html");
				iRequest.getOutput().write(("<html><head><title>CATSOAPServlet</title></head>" + "<body><h1>CATSOAPServlet</h1>" + "<p>HTTP GET not supported, HTTP POST must be used to contact service.</p>" + "</body></html>").GetBytes());
		}


//////////////////////////////////////////////////////////
// DATA MEMBERS
//////////////////////////////////////////////////////////

		// Monitor
		private static CATIMonitor mon = CATMonitorMgr.Get("CATSOAPServlet.WS");



		// Web services DS SOAP transport
		private IWsServerTransport _dsTransport = null;

		// Web services CAA SOAP transport
		private IWsServerTransport _caaTransport = null;
	};
}
