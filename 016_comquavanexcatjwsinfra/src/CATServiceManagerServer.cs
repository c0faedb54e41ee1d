/*
 * Turns a service name into an object for callers on the server. Java-language services that run
 * in this server are taken from object pools, one pool per service id; all other services become
 * remote proxies built by queryService and cached. Inside a transaction, each pooled instance is
 * bound to the transaction id, so repeated lookups in that transaction return the same instance. A
 * ServiceTxListener then gives those instances back to their pools once the transaction completes.
 * runsInThisServer decides whether a service is local by comparing the service's access point with
 * this server's own servicerouter URL.
 */
using System;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsytransaction;
using com.quavanex.catjwsinfra.catjwsipool;
using com.quavanex.catjwsinfra.directory;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.uddiitf;
using com.ms.vjsharp;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using com.ms.vjsharp.util;

namespace com.quavanex.catjwsinfra
{

  /// <summary> Server implementation for <code>CATServiceManager</code>.
	/// </summary>
	/// <seealso cref="CATServiceManager">
	/// </seealso>
  public class CATServiceManagerServer : CATServiceManagerBase
	{
    /// <summary> Basic constructor
		/// </summary>
    [JavaFlags(4)]
    public CATServiceManagerServer()
    {
      // These maps belong to each manager instance, while the runsInThisServer cache is static and
      // shared by every instance.
      _serviceIdToPool = new java.util.HashMap();
      _serviceIdToProxy = new java.util.HashMap();
      _serviceIdToItfDescriptor = new java.util.HashMap();
      _txToServices = new java.util.HashMap();
    }

    /// <summary> Instance initializer (linking to Service Directory).
		/// </summary>
    [JavaFlags(4)]
    public override void init()
    {
      try
      {
        // Any failure is wrapped and traced only when tracing is on, so init never throws and the
        // manager stays usable without a linked directory.
        InternalServiceManager.initializeServiceDirectory(CATSession.getCurrentSession());
      }
      catch (System.Exception ex)
      {
        java.lang.Throwable ex2 = ThrowableWrapper.wrapThrowable(ex);
        if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
          mon.traceException("error init", ex2);
      }
    }

    /// <summary> Finds the service <code>targetService</code>.
		/// </summary>
		/// <param name="targetService">  Name (may be <code>urn:DirectoryName:ServiceId</code> or a supplied name in a previous call to <code>exposeService</code>).
		/// </param>
		/// <returns> Service proxy or <code>null</code> if the service could not be found.
		/// </returns>
    public override Object findService(String targetService)
    {
      // The one-argument form always applies the locality test.
      return findService(targetService, true);
    }

    /// <summary>
    /// With bCheck false the locality result is ignored: any Java-language descriptor is served
    /// from the local pool. runsInThisServer is still evaluated, and its result may still be
    /// cached.
    /// </summary>
    public virtual Object findService(String targetService, bool bCheck)
    {
      if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
      {
        mon.traceText("CATServiceManagerServer.findService(" + targetService + ")");
        mon.traceText("Service asked through " + CATSession.getCurrentSession().getProperty("HTTP.Server"));
      }

      //_serviceIdToProxy is another cache and data in it is only for remote services
      Object local = _serviceIdToProxy.get(targetService);

      // This cache is keyed by the full targetService string and only ever holds remote proxies,
      // so a hit skips the descriptor lookup and the locality check.
      if (local != null)
      {
        if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
        {
          mon.traceText("Using cached proxy");
        }
      }
      else
      {
        String serviceId = getServiceId(targetService);

        if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
          mon.traceText("Service identifier: " + serviceId);

        // Find the service descriptor up through model HOP
        ServiceDescriptor descriptor = ServiceDescriptor.getDescriptorById(serviceId);
        // Does X run in-process in this JVM ?
        bool runsHere = runsInThisServer(targetService, descriptor);

        if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
          mon.traceText("Service runs in this server: " + runsHere);

        // If language java and the service may run here, use the local pool
        if ((descriptor != null) && descriptor.getLanguage().Equals((ServiceDescriptor.Language.JAVA_LANGUAGE)) && (!bCheck || runsHere))
        {
            if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
              mon.traceText("Service is running locally");

            // If reading the transaction id fails, the stack trace is printed and the lookup goes
            // on as if no transaction were active.
            CATTransactionId currentTxId = null;
            CATTransactionManager tm = CATTransactionManager.getInstance();
            if (tm != null)
            {
              try
              {
                currentTxId = tm.getTransactionId();
              }
              catch (CATTransactionException txe)
              {
                txe.printStackTrace();
              }
            }

            if (currentTxId != null)
            {
              if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
                mon.traceText("Service is asked within a transaction scope");

              java.util.Map services = (java.util.Map)_txToServices.get(currentTxId);

              // The first lookup in a transaction creates its service map and registers exactly
              // one listener for it. Later lookups in the same transaction reuse the map.
              if (services == null)
              {
                services = new java.util.HashMap();
                _txToServices.put(currentTxId, services);

                ServiceTxListener listener = new ServiceTxListener(this, currentTxId);
                try
                {
                  tm.registerTransactionListener(listener);
                }
                catch (CATTransactionException txe)
                {
                  txe.printStackTrace();
                }
              }

              local = services.get(serviceId);
            }
            else
            {
              if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
                mon.traceText("Service is asked outside a transaction scope");
            }

            if (local == null)
            {
              // Pools are created lazily on first use, sized by the descriptor's pool size, and
              // kept for the life of the manager.
              Pool pool = (Pool)_serviceIdToPool.get(serviceId);

              if (pool == null)
              {
                PooledObjectFactory factory = new ServiceFactory(descriptor);
                pool = PoolManager.getInstance().createPool(descriptor.getPoolSize(), factory);
                _serviceIdToPool.put(serviceId, pool);
              }

              // If the pool yields null, nothing is recorded and null is returned.
              local = pool.get();

              // Only instances obtained inside a transaction are recorded for return to their
              // pool. The map fetched here is the one found or created earlier in this call.
              if ((local != null) && (currentTxId != null))
              {
                java.util.Map services = (java.util.Map)_txToServices.get(currentTxId);
                services.put(serviceId, local);
              }
            }
        }
        else
        {
          if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
            mon.traceText("Service is remotely defined");

          // Else service could be not-so-trivially found, or local-only or whatever...
          Object[] ret = queryService(targetService);

          if (ret != null)
          {
            // queryService returns {proxy, interface descriptor}.
            local = ret[0];
            // Add to cache for remote services
            if ((descriptor == null) || !descriptor.getLanguage().Equals((ServiceDescriptor.Language.JAVA_LANGUAGE)))
              _serviceIdToProxy.put(targetService, local);
            // The interface descriptor is recorded even when the proxy is not cached, for example
            // a Java service that does not run here.
            _serviceIdToItfDescriptor.put(serviceId, ret[1]);
          }
        }
      }

      return (local);
	  }


    public override Object getInterface(String serviceId)
    {
      // On the first request this triggers a lookup. A service served from a local pool records no
      // descriptor, so for such a service the result is null and each call repeats the lookup.
      if (!_serviceIdToItfDescriptor.containsKey(serviceId))
        findService(serviceId);

      return (_serviceIdToItfDescriptor.get(serviceId));
    }

    /// <summary>
    /// Registered once per transaction; it hands every instance bound to that transaction back to
    /// its pool.
    /// </summary>
    [JavaFlags(34)]
    [JavaInterfaces("1;com/quavanex/catjsystem/catjsytransaction/CATTransactionListener;")]
    private class ServiceTxListener : CATTransactionListener
    {
      private CATTransactionId _associatedTx;

      // Enclosing manager
      [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
      private CATServiceManagerServer _manager;

      public ServiceTxListener(CATServiceManagerServer o, CATTransactionId iTx)
      {
        _manager = o;
        _associatedTx = iTx;
      }

      /// <summary>
      /// The completion status is not examined, so instances are returned on commit and on rollback
      /// alike.
      /// </summary>
      public virtual void afterCompletion(int status)
      {
        if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
          mon.traceText("Transaction finished, return services to pools");

        java.util.Map services = (java.util.Map)_manager._txToServices.get(_associatedTx);

        if (services != null)
        {
          java.util.Iterator it = services.entrySet().iterator();

          while (it.hasNext())
          {
            java.util.Map.Entry e = (java.util.Map.Entry)it.next();
            String serviceId = (String)e.getKey();
            Object service = e.getValue();

            // Entries whose pool or instance is null are skipped.
            Pool pool = (Pool)_manager._serviceIdToPool.get(serviceId);

            if ((pool != null) && (service != null))
              pool.put(service);
          }
        }

        // The transaction's mapping is dropped even when no services were found for it.
        _manager._txToServices.remove(_associatedTx);

        _associatedTx = null;
      }
      public virtual void beforeCompletion() { }
    }
    [JavaFlags(42)]
    [JavaInterfaces("1;com/quavanex/catjsystem/CATIAlarmListener;")]

		private class DescriptorCache : CATIAlarmListener
		{
			/// <summary>
			/// Static, so every DescriptorCache shares one map keyed by ServiceDescriptor.
			/// </summary>
			private static java.util.Map _cache = new java.util.HashMap();

			/// <summary>
			/// In milliseconds: 3,600,000 ms is one hour.
			/// </summary>
			private const long TIMEOUT = 3600000; 

			/// <summary>
			/// Each alarm empties the cache and schedules the next alarm, so the clearing repeats
			/// every TIMEOUT.
			/// </summary>
			public virtual void alarm()
			{
				_cache.clear (); 
				CATAlarmManager.getInstance().create (TIMEOUT, this);
			}

      public virtual java.lang.Boolean get(ServiceDescriptor descriptor)
			{
				return (java.lang.Boolean) _cache.get(descriptor);
			}

      public virtual void put(ServiceDescriptor descriptor, java.lang.Boolean value)
			{
				_cache.put(descriptor, value);
			}


		}
	  /// <summary>
	  /// Returns true when the service should run in-process. The default answer, used whenever an
	  /// exception occurs, is true.
	  /// </summary>
	  bool runsInThisServer(String targetService, ServiceDescriptor descriptor)
		{
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("CATServiceManagerServer.runsInThisServer()");

			// Get current service directory URI
			try
			{
				String directoryUri = CATSession.getCurrentSession().getEnv().getValue("CATJWSServiceDirectory", null);
			
				if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				{
					mon.traceText("ServiceDirectory.CATENVIRONMENT_SD_URI: " + directoryUri);
				}

				// When no directory URI is configured, a "urn..." name is treated as local.
				if ((directoryUri == null) && (targetService.StartsWith("urn")))
				{
					// It means we are in the model.

					return (true);
				}
			}
			catch (System.Exception)
			{
				// Any failure while reading the session environment, such as a missing current
				// session, counts as local.
				return true;
			}

			// Retreives value from cache
			java.lang.Boolean cachedRunsInThisServer = _runsInThisServerCache.get(descriptor);

			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
        mon.traceText("Reading cache returns: " + cachedRunsInThisServer);
			// Only a cached true short-circuits; a cached false is recomputed on every call.
			if (cachedRunsInThisServer != null && cachedRunsInThisServer.booleanValue())
			{
				return (true);
			}

			// By default, the service is considered to run in this server.
			bool inThis = true;

			try
			{
				// Search for the access point
				java.net.URL serviceURL = null;

				// If targetService starts with "http://" then targetService is used
				// as it is.
				if (targetService.StartsWith("http://"))
				{
					String targetServiceRootURI = targetService.Substring(0, targetService.IndexOf("urn"));
					String targetServiceIdentifier = descriptor.getId().Replace(":", "!");
					serviceURL = new java.net.URL(targetServiceRootURI + targetServiceIdentifier);
				}
				else
				{
			// Non-URL names take their access point from the service directory held in _directory.
			ServiceInfo serviceInfo = _directory.queryService(descriptor.getId());

					if (serviceInfo != null)
					{
						if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
		  				mon.traceText("Service endpoint URI value read from Service Directory");

						serviceURL = new java.net.URL(serviceInfo.getAccessPoint());
					}
					else if ("CATServiceDirectory".Equals(descriptor.getId()))
					{
						// If current URI equals the Service Directory URI this means that SD local access is used.
						if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
		  				mon.traceText("Invoking Service Directory locally");

						// The service directory itself is not listed in the directory, so it is
						// treated as local.
						return (true);
					}
				}
			
				CATSession iSession = CATSession.getCurrentSession();
				String httpServer = (String)iSession.getProperty("HTTP.Server");
				String contextPath = (String)iSession.getProperty("HTTP.ContextPath");
				java.net.URL currentURL = new java.net.URL(httpServer + contextPath + "/servicerouter?service=" + descriptor.getId().Replace(":", "!"));

				if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				{
					mon.traceText("Current URI: " + currentURL.toExternalForm());
					mon.traceText("Service endpoint URI: " + ((serviceURL != null) ? serviceURL.toExternalForm() : "null"));
				}

				// On an exact match this returns before the result is cached.
				if (currentURL.Equals(serviceURL))
				{
					return (true);
				}

				// Checks whether this URL is a reference to this computer.
				if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				{
					if (!serviceURL.getProtocol().Equals(currentURL.getProtocol()))
						mon.traceText("Different protocol");
					if(!serviceURL.getHost().Equals(currentURL.getHost()))
						mon.traceText("Different host");
					if(serviceURL.getPort() != currentURL.getPort())
						mon.traceText("Different port");
					if(!serviceURL.getFile().Equals(currentURL.getFile()))
						mon.traceText("Different file");
				}

				// If serviceURL is null, this call throws; the catch below keeps inThis true.
				String targetServiceFile = serviceURL.getFile();

				if (!targetServiceFile.Equals(currentURL.getFile()))
				{
					inThis = false;
				}
				else
				{
					// We check whether targetService host or its IP address is an alias
					String urlString = serviceURL.toExternalForm();
					int index = urlString.IndexOf(targetServiceFile);

		urlString = urlString.Substring(0 , index);

					bool isHostAlias = CATServletManager.isHostAlias(urlString);
					if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
						mon.traceText("CATServletManager.isHostAlias(" + urlString + ") returns: " + isHostAlias);

					if (!isHostAlias)
						inThis = false;
				}
			}
			catch (System.Exception ex)
			{
				java.lang.Throwable ex2 = ThrowableWrapper.wrapThrowable(ex);
				if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
					mon.traceException("Unexpected error", ex2);
			}

			if (!targetService.StartsWith("http://"))
				_runsInThisServerCache.put(descriptor, (inThis) ? java.lang.Boolean.TRUE : java.lang.Boolean.FALSE);

			return (inThis);
		}

		// Service identifier --> service proxy
		private java.util.Map _serviceIdToProxy;

		// Service identifier --> service pool
		private java.util.Map _serviceIdToPool;

		// Service identifier --> interface descriptor
		private java.util.Map _serviceIdToItfDescriptor;

		// Transaction id --> services involved
		private java.util.Map _txToServices;

		/// <summary>
		/// Shared by all server managers and cleared only by its alarm.
		/// </summary>
		private static DescriptorCache _runsInThisServerCache = new DescriptorCache();
	}//-- CATServiceManagerServer
}//-- package
