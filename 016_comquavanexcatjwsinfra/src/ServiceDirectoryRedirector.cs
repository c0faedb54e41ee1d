namespace com.quavanex.catjwsinfra {
    using System;
    using java.util;
    using com.quavanex.catjsystem.catjsymonitor;
    using com.quavanex.catjwsinfra.directory;

    /// <summary>
    /// Redirects all service directory operations to the service directory instance
    /// hosted by the service manager.
    /// </summary>
    public class ServiceDirectoryRedirector : IServiceDirectory {
        // Logger.
        private static CATIMonitor mon = global::com.quavanex.catjsystem.catjsymonitor.CATMonitorMgr.Get("ServiceDirectoryRedirector.WS");

        /// <summary>
        /// Registers services in the service directory.
        /// </summary>
        /// <param name="services">Description of the services to register.</param>
        /// <exception cref="CATServiceException">
        /// Thrown when a runtime exception occurrs.
        /// </exception>
        public virtual void addServices(ServiceInfo[] services) {
            // The trace is written at level 1 before the call is delegated.
            if (mon.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) mon.traceText("ServiceDirectoryRedirector.addServices");
            // The target is fetched from the manager on every call, never cached, so a replacement
            // directory is picked up at once.
            ((CATServiceManagerBase)CATServiceManager.getInstance()).getServiceDirectory().addServices(services);
        }

        /// <summary>
        /// Queries the service directory to get information for a specific service.
        /// </summary>
        /// <param name="serviceId">The service ID.</param>
        /// <returns>The information or <code>null</code> if the specified service
        /// was not found.</returns>
        /// <exception cref="CATServiceException">
        /// Thrown when a runtime exception occurrs.
        /// </exception>
        public virtual ServiceInfo queryService(String serviceId) {
            if (mon.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) mon.traceText("ServiceDirectoryRedirector.queryService");
            // A missing service gives back the manager directory's own null result unchanged.
            return ((CATServiceManagerBase)CATServiceManager.getInstance()).getServiceDirectory().queryService(serviceId);
        }

        /// <summary>
        /// Queries the service directory to get a subset of registered services
        /// based on specified categorizations.
        /// </summary>
        /// <param name="categorizations">Categories specifications used
        /// to query the service directory.</param>
        /// <returns>The information about the services.</returns>
        /// <exception cref="CATServiceException">
        /// Thrown when a runtime exception occurrs.
        /// </exception>
        public virtual ServiceInfo[] queryServices(CategorizationInfo[] categorizations) {
            if (mon.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) mon.traceText("ServiceDirectoryRedirector.queryServices");
            // Exceptions from the manager's directory pass through with nothing caught here.
            return ((CATServiceManagerBase)CATServiceManager.getInstance()).getServiceDirectory().queryServices(categorizations);
        }

        /// <summary>
        /// Removes services from the service directory.
        /// </summary>
        /// <param name="serviceIds">The IDs of the services to remove.</param>
        /// <exception cref="CATServiceException">
        /// Thrown when a runtime exception occurrs.
        /// </exception>
        public virtual void removeServices(String[] serviceIds) {
            if (mon.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) mon.traceText("ServiceDirectoryRedirector.removeServices");
            // The ids are forwarded as given, so checking for unknown or duplicate ids is left to
            // the target directory.
            ((CATServiceManagerBase)CATServiceManager.getInstance()).getServiceDirectory().removeServices(serviceIds);
        }
    }
}
