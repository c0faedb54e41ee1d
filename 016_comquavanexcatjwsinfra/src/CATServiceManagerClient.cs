using System;
using com.quavanex.catjsystem;
using com.quavanex.catjwsinfra.directory;
using com.ms.vjsharp;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using com.ms.vjsharp.util;

namespace com.quavanex.catjwsinfra
{

  /// <summary> Client implementation for <code>CATServiceManager</code>.
	/// </summary>
	/// <seealso cref="CATServiceManager">
	/// </seealso>
	public partial class CATServiceManagerClient:CATServiceManagerBase
	{
    /// <summary> Basic constructor
		/// </summary>
    [JavaFlags(4)]
    public CATServiceManagerClient()
    {
      if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
      {
        mon.traceText("CATServiceManagerClient()");
      }
    // All three maps are created here so lookups never meet a null map.
    _serviceIdToProxy = new java.util.HashMap();
        _serviceIdToItfDescriptor = new java.util.HashMap();
        _serviceDirectoryUriToProxy = new java.util.HashMap();
    }


    /// <summary> Returns the Service Directory proxy, creating it if needed.
		/// </summary>
		/// <returns> Service Directory proxy or null if it could not be created.
		/// </returns>
    [JavaFlags(4)]
    public override IServiceDirectory getServiceDirectory()
    {
      if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
      {
        mon.traceText("CATServiceManagerClient.getServiceDirectory()");
        mon.traceText("Target service directory URI: " + _currentServiceDirectoryUri);
      }

      // Proxies are cached per directory URI, so switching CATJWSServiceDirectory between calls
      // reuses the proxy already built for each URI.
      IServiceDirectory iProxy = (IServiceDirectory)_serviceDirectoryUriToProxy.get(_currentServiceDirectoryUri);

      if (iProxy != null)
      {
        if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
        {
          mon.traceText("Using cached service directory proxy");
        }
        _directory = iProxy;
      }
      else
      {
        if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
        {
          mon.traceText("Creating service directory proxy");
        }
        try
        {
          InterfaceDescriptor itfDescriptor = new InterfaceDescriptor("CATServiceDirectory", typeof(IServiceDirectory).FullName, null, null, null);
          // The proxy address is the directory URI plus the service router path; a null URI gives
          // a "null/servicerouter..." address.
          _directory = (IServiceDirectory)GenericRemoteProxy.createProxy(itfDescriptor,
            _currentServiceDirectoryUri + "/servicerouter?service=CATServiceDirectory",
            getTransport());
          _serviceDirectoryUriToProxy.put(_currentServiceDirectoryUri, _directory);
        }
        catch (ConfigurationException ex)
        {
          if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
          {
            mon.traceException("Failed to create service directory proxy", ex);
          }

          // The configuration failure is turned into an unchecked exception, so callers of this
          // method see no checked exception.
          throw new java.lang.RuntimeException("Failed to create service directory proxy");
        }
      }
      return (_directory);
	  }


    /// <summary> Returns the interface descriptor of the service <code>serviceId</code>, looking the service up if needed.
		/// </summary>
		/// <param name="serviceId">  Service name.
		/// </param>
		/// <returns> Interface descriptor or <code>null</code> if the service could not be found.
		/// </returns>
    public override Object getInterface(String serviceId)
    {
      // A missing descriptor triggers a lookup whose side effect should fill the map; the result
      // is still null if the lookup does not.
      if (!_serviceIdToItfDescriptor.containsKey(serviceId))
        findService(serviceId);

      return _serviceIdToItfDescriptor.get(serviceId);
    }

		public virtual void reset()
		{
      // The directory proxy cache is kept on reset; only per-service entries are dropped.
      _serviceIdToProxy.clear();
      _serviceIdToItfDescriptor.clear();
		}

		// Service identifier --> service proxy
		private java.util.Map _serviceIdToProxy;
    // Service directory URI --> service directory proxy
    private java.util.Map _serviceDirectoryUriToProxy;

		// Service identifier --> interface descriptor
		private java.util.Map _serviceIdToItfDescriptor;

	}//-- CATServiceManagerClient
}//-- package
