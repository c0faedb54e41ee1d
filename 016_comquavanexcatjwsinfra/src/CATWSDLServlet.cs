namespace com.quavanex.catjwsinfra
{

	using java.lang;
	using java.util;
	using CATServlet = com.quavanex.catjsystem.CATServlet;
	using CATServletRequest = com.quavanex.catjsystem.CATServletRequest;
	using CATSession = com.quavanex.catjsystem.CATSession;
	using CATTrace = com.quavanex.catjsystem.CATTrace;
	using Utils = com.quavanex.catjwsinfra.uddi.Utils;

	/// <summary>
	/// <b>Role</b>: Servlet that generates WSDL implementation document.
	/// This servlet handles HTTP GET and POST method to generate WSDL 1.1
	/// implementation document from WSDL interface document description.
	/// </summary>
	public class CATWSDLServlet : CATServlet
	{

		/// <summary>
		/// <b>Role</b>:Handles HTTP GET method.
		/// The URL must have the following syntax :
		/// http://host:port/contextPath/wsdl?service=service_id
		/// 
		/// The implementation URL is used to set import location to the WSDL interface URL.
		/// An empty file is returned if any internal error occurs. </summary>
		/// <param name="pathInfo"> extra path information of the requested URI </param>
		/// <param name="session"> CATIA session object </param>
		/// <param name="request"> request object </param>
		/// <exception cref="IOException"> when an I/O exception of some sort has occurred </exception>
		public override void request(string pathInfo, CATSession session, CATServletRequest request)
		{
			// Handles HTTP requests

			string requestMethod = request.getMethod();

			// Only GET and POST are served; any other method is traced and gets no body at all.
			if (requestMethod == null || (!requestMethod.Equals("GET") && !requestMethod.Equals("POST")))
			{
				// Invalid request method...
				TraceUtils.traceError(_trace, "Invalid request method: " + requestMethod);
			}
			else
			{
				java.io.OutputStream output = request.getOutput();

				string serviceId = request.getParameter("service");

				// Without a service id no document can be built, so a plain-text explanation is
				// written instead.
				if (serviceId == null)
				{
					TraceUtils.traceError(_trace, "Missing 'service' parameter to the servlet request URL");

					request.setContentType("text/plain");
						output.write("Unable to generate the content of the WSDL implementation document.".GetBytes());
						output.write("\nReason: Missing 'service' parameter to the servlet request URL".GetBytes());
					output.write("\nRequest URL must have the following syntax : http://host:port/contextPath/wsdl?service=value".GetBytes());
				}
				else
				{
				   // Stays false when generation throws or returns null, so both cases end in the
				   // same plain-text error reply.
				   bool docGenerated = false;

					try
					{
						// The id arrives with ':' encoded as "%3A" by encodeId, so it must be
						// decoded before the descriptor lookup.
						serviceId = decodeId(serviceId);

						StringBuffer doc = generateWsdlImplementationDocument(serviceId);

						if (doc != null)
						{
							request.setContentType("text/xml");
								output.write(doc.ToString().GetBytes());

							docGenerated = true;                                
						}
					}
					catch (global::System.Exception e)
					{
						// Converts the .NET exception into a java.lang.Throwable so the trace
						// utilities can log it.
						Throwable t = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e);
						TraceUtils.traceError(_trace, "Unable to generate the content of the WSDL implementation document");
						TraceUtils.traceException(_trace, t);
					}
			  
					// Only reached when nothing was written yet, so the error text never follows a
					// partial document.
					if (!docGenerated)
					{
						request.setContentType("text/plain");
							output.write("Unable to generate the content of the WSDL implementation document.".GetBytes());
							output.write("\nReason: an internal error has occurred".GetBytes());
							output.write("\nActivate 'WSDLServlet' trace and see log for details".GetBytes());
					}
				}
			}
		}

		/// <summary>
		/// Every missing piece throws, and the caller turns any exception into the plain-text error
		/// reply.
		/// </summary>
		private StringBuffer generateWsdlImplementationDocument(string serviceId)
		{
			if (serviceId == null)
				throw new java.lang.NullPointerException("Service descriptor ID is null");

			TraceUtils.traceInfo(_trace, "Service descriptor ID: " + serviceId);

			ServiceDescriptor sd = ServiceDescriptor.getDescriptorById(serviceId);

			if (sd == null)
				throw new NullPointerException("Unable to retrieve service descriptor file");

			// Only CAA services get an implementation document; internal services are refused
			// here.
			if (!sd.isCaa())
				throw new Exception("WSDL implementation document not generated for internal services");
    
			InterfaceDescriptor id = sd.getInterfaceDescriptor();

			if (id == null)
				throw new NullPointerException("Unable to retrieve interface descriptor file");

			string interfaceId = id.getId();

			if (interfaceId == null)
				throw new NullPointerException("Interface descriptor ID is null");

			TraceUtils.traceInfo(_trace, "Interface descriptor ID: " + interfaceId);

			StringBuffer doc = new StringBuffer();

			doc.append("<?xml version=\"1.0\" encoding=\"UTF-8\" ?>\n");
			doc.append("<definitions");
			// Ids are inserted without XML escaping, so an id containing quotes or '&' would break
			// the document.
			doc.append(" targetNamespace=\"" + serviceId + "\"");
			doc.append(" xmlns=\"" + WSDL_URI + "\"");
			// The ns1 prefix is bound to the interface id so the port binding below can refer to
			// ns1:binding.
			doc.append(" xmlns:ns1=\"" + interfaceId + "\"");
			doc.append(" xmlns:soap=\"" + SOAP_URI + "\"" + ">\n");

			// Puts the import element
			string implementationUrl = getWsdlInterfaceDocumentUrl(interfaceId);
			// This is the interface document URL used as the import location, despite the wording
			// of the trace.
			TraceUtils.traceInfo(_trace, "WSDL implementation document URL:" + implementationUrl);
			doc.append(" <import");
			doc.append(" namespace=\"" + interfaceId + "\"");
			doc.append(" location=\"" + implementationUrl + "\"" + "/>\n");

			// Retrieves the local part name of the service
			string serviceLocalPartName = Utils.getLocalPartFromId(serviceId);
			TraceUtils.traceInfo(_trace, "Service name:" + serviceLocalPartName);

			// Puts the service element
			doc.append("  <service");
			doc.append(" name=\"" + serviceLocalPartName + "\">\n");

			// Retrieves the local part name of the interface
			string interfaceLocalPartName = Utils.getLocalPartFromId(interfaceId);
			TraceUtils.traceInfo(_trace, "Interface name:" + interfaceLocalPartName);

			// Retrieves the binding local name.
			string bindingLocalPartName = Utils.getBindingLocalName(interfaceLocalPartName);
			TraceUtils.traceInfo(_trace, "Binding local name:" + bindingLocalPartName);

			// Retrieves the port local name.
			string portLocalPartName = Utils.getPortLocalName(serviceLocalPartName);
			TraceUtils.traceInfo(_trace, "Port local name:" + portLocalPartName);

			// Puts the port element
			doc.append("   <port");
			doc.append(" binding=\"ns1:" + bindingLocalPartName + "\"");
			// The port start tag has no newline after it, so the address element follows on the
			// same line.
			doc.append(" name=\"" + portLocalPartName + "\">");

			// Puts the address element

			string endpointUrl = getEndpointUrl(serviceId);

			TraceUtils.traceInfo(_trace, "Endpoint URL:" + endpointUrl);

			doc.append("    <soap:address");
			doc.append(" location=\"" + endpointUrl + "\"" + "/>\n");

			doc.append("   </port>");
			doc.append("  </service>");
			doc.append("</definitions>");

			return doc;
		}

		/// <returns> web application root URI. It is composed from 'HTTP.Server' parameter
		/// and 'HTTP.ContextPath' parameter stored in CATSession object </returns>
		/// <exception cref="NullPointerException"> when CATSession is null or 'HTTP.Server' 
		/// is null or 'HTTP.ContextPath' is null </exception>
		public static string getRootUri()
		{
			// Both properties are read from the current session, so this only works on a thread
			// that has a session.
			CATSession session = CATSession.getCurrentSession();
			if (session == null)
				throw new NullPointerException("CATSession is null");

			string server = (string) session.getProperty("HTTP.Server");

			if (server == null)
				throw new NullPointerException("HTTP.Server property value is null");

			string contextPath = (string) session.getProperty("HTTP.ContextPath");

			if (contextPath == null)
				throw new NullPointerException("HTTP.ContextPath property value is null");

			// SLASHes
			server = server + ((server.EndsWith("/") || contextPath.StartsWith("/")) ? "" : "/");
			contextPath = contextPath + (contextPath.EndsWith("/") ? "" : "/");

			return server + contextPath;
		}

		/// <summary>
		/// <b>Role</b>: Build an endpoint URL for a given service.
		/// (e.g : http://host:port/contextPath/servicerouter?service=service_id) </summary>
		/// <returns> a String corresponding to build an endpoint URL for a given service.
		///  </returns>
		public static string getEndpointUrl(string serviceId)
		{
			if (serviceId == null)
				throw new NullPointerException("Service Descriptor ID is null");

			// Get the root URI, for example: "http://server:port/contextPath/"
			string rootUri = getRootUri();

			// The endpoint service URL is :
			// http://host:port/contextPath/servicerouter?service=service_id
			return rootUri + "servicerouter?service=" + serviceId.Replace(':', '!');

		}

		/// <summary>
		/// <b>Role</b>: Build an interface URL for a given interface id.
		/// (e.g : http://host:port/contextPath/file/resources/wsdl/routeName/modName/interface.wsdl) </summary>
		/// <returns> a String corresponding to build an interface URL for a given interface id.
		///  </returns>
		public static string getWsdlInterfaceDocumentUrl(string interfaceId)
		{
			if (interfaceId == null)
				throw new NullPointerException("Interface Descriptor ID is null");

			string localName = Utils.getLocalPartFromId(interfaceId);

			string framework = null;
			string module = null;

			// With an id such as "urn:com:quavanex:fw:mod:Name", tokens 4 and 5 give framework "fw"
			// and module "mod".
			StringTokenizer tokenizer = new StringTokenizer(interfaceId,":");
			int nb = 0;
			while(tokenizer.hasMoreTokens())
			{
			  tokenizer.nextToken();
			  nb = nb +1;
			  // At the third token the next two are consumed inside the loop; with fewer than five
			  // tokens nextToken throws instead of leaving them null.
			  if (nb == 3)
			  {
				  framework = tokenizer.nextToken();
				  module = tokenizer.nextToken();
			  }
			}

			if ((framework == null) || (module == null))
				throw new NullPointerException("Unable to compute framework and/or module name");

			// Get the root URI, for example: "http://server:port/contextPath/"
			string rootUri = getRootUri();

			// Location string to service interface URL is :
			// http://host:port/contextPath/file/resources/wsdl/routeName/modName/interface.wsdl
			return rootUri + "file/resources/wsdl/" + framework + "/" + module + "/" + localName + ".wsdl";
		}

		/// <summary>
		/// <b>Role</b>: Build an implementation URL for a given service id.
		/// (e.g : http://host:port/contextPath/wsdl?service=service_id) </summary>
		/// <returns> a String corresponding to build an implementation URL for a given service id.
		///  </returns>
		public static string getWsdlImplementationDocumentUrl (string serviceId)
		{
			if (serviceId == null)
				throw new NullPointerException("Service Descriptor ID is null");

			// Get the root URI, for example: "http://server:port/contextPath/"
			string rootUri = getRootUri();

			// The interface document URL is :
			// http://host:port/contextPath/wsdl?service=service_id
			return rootUri + "wsdl?service=" + encodeId(serviceId);
		}

		/// <param name="id"> the string to encode </param>
		/// <returns> the encoded URL String </returns>
		public static string encodeId(string id)
		{
			StringBuffer encodedId = new StringBuffer();
			// Only ':' is encoded; every other character, including '%', is copied unchanged.
			for (int i = 0 ; i < id.Length ; i++)
			{
				char c = id[i];
				if (c == ':')
					encodedId.append("%3A");
				else
					encodedId.append(c);
			}
			return encodedId.ToString();
		}

		/// <param name="id"> the string to decoded </param>
		/// <returns> the decoded string </returns>
		public static string decodeId(string id)
		{
			StringBuffer decodedId = new StringBuffer();
			for (int i = 0 ; i < id.Length ; i++)
			{
				char c = id[i];
				// Any '%' is taken as an encoded ':' and the two following characters are skipped,
				// whatever they are.
				if (c == '%')
				{
					decodedId.append(":");
					i += 2;
				}
				else
					decodedId.append(c);
			}
			return decodedId.ToString();
		}

		//////////////////////////////////////////////////////////
		// DATA MEMBERS
		//////////////////////////////////////////////////////////
		private static CATTrace _trace = CATTrace.getTrace(typeof(CATWSDLServlet));

		private const string SOAP_URI = "http://schemas.xmlsoap.org/wsdl/soap/";
		private const string WSDL_URI = "http://schemas.xmlsoap.org/wsdl/";
	}
}
