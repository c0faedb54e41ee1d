namespace com.quavanex.catjwsinfra
{
	using CATServletRequest = com.quavanex.catjsystem.CATServletRequest;
	using CATSession = com.quavanex.catjsystem.CATSession;

	public partial class CATSOAPServlet
	{
		/// <summary>
		/// <b>Role</b>: Handles the POST method: finds the service named by the 'service' parameter
		/// (':' may be written '!'), answers "alive" to a ping (ping=true), hands a C++ service to the
		/// C++ dispatcher and any other to a server transport with the service instance: the binary
		/// DS transport for an "application/octetstream" body, the SOAP transport otherwise. The
		/// transports are in the transport assembly and are found by name.
		/// </summary>
		public virtual void requestPost(string iPathInfo, CATSession iSession, CATServletRequest iRequest)
		{
			string serviceParam = iRequest.getParameter("service");
			if (serviceParam == null)
			{
				iRequest.sendError(400, "Missing service parameter");
				return;
			}
			string serviceId = CATWSDLServlet.decodeId(serviceParam).Replace("!", ":");
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("CATSOAPServlet.requestPost(" + serviceId + ")");
			// Starting the service manager registers the service directory's descriptor.
			CATServiceManagerServer manager = (CATServiceManagerServer)CATServiceManager.getInstance();
			ServiceDescriptor descriptor = ServiceDescriptor.getDescriptorById(serviceId);
			if (descriptor == null)
			{
				iRequest.sendError(404, "Unknown service " + serviceId);
				return;
			}
			if ("true".Equals(iRequest.getParameter("ping")))
			{
				iRequest.setContentType("text/plain");
				iRequest.getOutput().write("alive".GetBytes());
				return;
			}
			if (descriptor.getLanguage().Equals(ServiceDescriptor.Language.CPP_LANGUAGE))
			{
				com.quavanex.catjwsinfra.catjwsicppdispatcher.RemoteConnectionManager.getInstance().sendAndReceive(descriptor, iRequest);
				return;
			}
			lock (this)
			{
				if (_dsTransport == null)
					_dsTransport = (IWsServerTransport)global::java.lang.Class.forName("com.quavanex.catjwsinfra.transport.bin.IWsServerTransportDsBinImpl, CATJWSInfraTransport").newInstance();
				if (_caaTransport == null)
					_caaTransport = (IWsServerTransport)global::java.lang.Class.forName("com.quavanex.catjwsinfra.transport.soap.IWsServerTransportDsSoapImpl, CATJWSInfraTransport").newInstance();
			}
			object service = manager.findService(serviceId, false);
			string contentType = iRequest.getContentType();
			IWsServerTransport transport = (contentType != null && contentType.StartsWith("application/octetstream")) ? _dsTransport : _caaTransport;
			transport.invoke(new IWsRequestServletImpl(iRequest), service, descriptor);
		}
	}
}
