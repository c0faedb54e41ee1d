using System;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
using com.quavanex.catjwsinfra.directory;
using com.ms.vjsharp;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using com.ms.vjsharp.util;

namespace com.quavanex.catjwsinfra
{

  /// <summary> Implementation base class for <code>CATServiceManager</code> (client and server versions).
	/// </summary>
	/// <seealso cref="CATServiceManager">
	/// </seealso>
  [JavaFlags(1056)]
	abstract public class CATServiceManagerBase : CATServiceManager
	{
    /// <summary> Returns the Service Directory proxy.
		/// </summary>
		/// <returns> Service Directory proxy (may be null).
		/// </returns>
    [JavaFlags(4)]
    public virtual IServiceDirectory getServiceDirectory()
    {
      if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
      {
        mon.traceText("CATServiceManagerBase.getServiceDirectory()");
      }

      // May return null if no directory has been set; subclasses such as the client version
      // override this to build and cache a proxy on demand.
      return (_directory);
	  }

    /// <summary> Sets the Service Directory upon request.
		/// </summary>
		/// <param name="iDirectory">  Service Directory proxy (may be null).
		/// </param>
    [JavaFlags(4)]
    public virtual void setServiceDirectory(IServiceDirectory iDirectory)
    {
      _directory = iDirectory;
	  }

    /// <summary> Finds all the services satisfying a set of categorations.
		/// </summary>
		/// <param name="categories">  Table of categorizations (name, value).
		/// </param>
		/// <seealso cref="CATServiceManager.findServices">
		/// </seealso>
    public override java.util.Vector findServices(java.util.Hashtable categories)
    {
      java.util.Vector services = new java.util.Vector();

      try
      {
        // Retrieve the current service directory URI
        CATSession session = CATSession.getCurrentSession();
        // Without a session or environment the URI from the previous call is kept, so the query
        // may target whichever directory was last resolved.
        if (session != null)
        {
          CATEnvironment env = session.getEnv();
          if (env != null)
            _currentServiceDirectoryUri = env.getValue("CATJWSServiceDirectory", null);
        }

        if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace) && (_currentServiceDirectoryUri == null))
          mon.traceText("CATJWSServiceDirectory variable not defined");

        // Create buffer for queries
        CategorizationInfo[] queries = new CategorizationInfo[categories.size()];

        // Instantiate buffer queries with values from supplied hashtable
        java.util.Enumeration keys = categories.keys();
        // The buffer is sized from categories.size() before enumerating, so the table must not
        // change while this loop runs.
        int i = 0;
        while (keys.hasMoreElements())
        {
          queries[i] = new CategorizationInfo();
          queries[i].setName((String)keys.nextElement());
          // Values are looked up by the key just read, so each entry becomes one name/value query;
          // an empty table sends a zero-length query array.
          queries[i].setValue((String)categories.get(queries[i].getName()));
          i++;
        }

        // Perform query on service directory
        ServiceInfo[] info = getServiceDirectory().queryServices(queries);

        if (info != null)
        {
          for (i = 0; i < info.Length; i++)
          {
            // Null entries in the directory reply are skipped, so the result only holds wrapped
            // services.
            if (info[i] != null)
              services.addElement(new CategorizedService(info[i]));
          }
        }
      }
      catch (CATServiceException ex)
      {
        if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
          mon.traceException("", ex);
      }

      // Only CATServiceException is caught; any other failure propagates, while a directory error
      // yields an empty vector.
      return (services);
    }

    /// <summary> Returns the proper transport object depending on the CATJWS_TRANSPORT_SOAP property.
		/// </summary>
    [JavaFlags(20)]
    public IWsClientTransport getTransport()
		{
			// The comparison ignores case and a missing property counts as false, so the default
			// transport is _dsTransport.
			if (String.Equals("true", java.lang.System.getProperty("CATJWS_TRANSPORT_SOAP"), StringComparison.OrdinalIgnoreCase))
				return _caaTransport;
			else
				return _dsTransport;
	  }

    /// <summary> Builds a remote proxy for <code>targetService</code>: the access point is the
		/// target itself when it is a URL, else the one the service directory gives; the interface is
		/// the one of the local service descriptor, else the one the directory names.
		/// </summary>
		/// <returns> {proxy, interface descriptor}, or <code>null</code> if the service is unknown.
		/// </returns>
    protected internal virtual Object[] queryService(String targetService)
    {
      String serviceId = getServiceId(targetService);
      String accessPoint = targetService.StartsWith("http://") ? targetService : null;
      ServiceDescriptor descriptor = ServiceDescriptor.getDescriptorById(serviceId);
      InterfaceDescriptor itf = (descriptor != null) ? descriptor.getInterfaceDescriptor() : null;

      if (accessPoint == null || itf == null)
      {
        IServiceDirectory directory = getServiceDirectory();
        ServiceInfo info = (directory != null) ? directory.queryService(serviceId) : null;
        if (info == null)
        {
          if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
            mon.traceText("Service " + serviceId + " unknown to the service directory");
          return (null);
        }
        if (accessPoint == null)
          accessPoint = info.getAccessPoint();
        if (itf == null && info.getInterface() != null)
          itf = InterfaceDescriptor.getDescriptor(info.getInterface().getInterfaceId());
      }
      if (accessPoint == null || itf == null)
        return (null);

      return (new Object[] { GenericRemoteProxy.createProxy(itf, accessPoint, getTransport()), itf });
    }

    [JavaFlags(20)]
		public String getServiceId(String targetService)
		{
			String serviceId = null;

			if (targetService.StartsWith("http://"))
			{
				int pos = targetService.IndexOf("urn:");
				serviceId = (pos >= 0) ? targetService.Substring(pos) : targetService;
			}
      else
				serviceId = targetService;

			return serviceId;
		}

		
		/// <summary> Client transports.
		/// </summary>
		public IWsClientTransport _dsTransport = newTransport("com.quavanex.catjwsinfra.transport.bin.IWsClientTransportDsBinImpl");
    public IWsClientTransport _caaTransport = newTransport("com.quavanex.catjwsinfra.transport.soap.IWsClientTransportDsSoapImpl");

    /// <summary> A client transport of the transport assembly, found by name; null when it is not there. </summary>
    private static IWsClientTransport newTransport(String className)
    {
      try
      {
        return (IWsClientTransport)java.lang.Class.forName(className + ", CATJWSInfraTransport").newInstance();
      }
      catch (System.Exception ex)
      {
        if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
          mon.traceException("No transport " + className, ThrowableWrapper.wrapThrowable(ex));
        return (null);
      }
    }

    /// <summary> Service Directory proxy. 
		/// </summary>
		public IServiceDirectory _directory;

		/// <summary>
		/// Refreshed on each findServices call from the session environment; the client uses it as
		/// the key for its directory proxy cache.
		/// </summary>
		public String _currentServiceDirectoryUri;

	}//-- CATServiceManagerBase
}//-- package
