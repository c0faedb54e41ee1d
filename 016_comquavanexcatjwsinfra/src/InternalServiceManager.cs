/*
 * Chooses the service directory that CATServiceManager uses, then publishes this server's Java
 * services and the two SSO services into it, or removes them. initializeServiceDirectory guards
 * setServiceDirectory with the class lock and the _initDone flag. setServiceDirectory picks one of
 * three directories from the CATJWSServiceDirectory setting and the session's HTTP.Server and
 * HTTP.ContextPath: a local master directory, a locally hosted ServiceDirectory, or a remote
 * proxy. Only a local master is filled at startup, by publishServices and then
 * publishSSOWebServices. Every directory call goes through addServices, removeServices or
 * queryServices, which register an InternalServiceManagerLogin for that call so authentication
 * challenges can be answered from environment settings.
 */
namespace com.quavanex.catjwsinfra
{
	public class InternalServiceManager
	{
		/// <summary>
		/// Class object of this type, used as the monitor in initializeServiceDirectory so the
		/// check-and-set of _initDone is done by one thread at a time.
		/// </summary>
		[com.ms.vjsharp.cor.JavaFlags(32778)]
		[System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
		private static java.lang.Class classLock = java.lang.Class.FromType(typeof(InternalServiceManager));
		/// <summary>
		/// Shared trace monitor for this class and the nested login class; every use checks
		/// isTracing first, so trace strings are only built when general tracing is on.
		/// </summary>
		private static com.quavanex.catjsystem.catjsymonitor.CATIMonitor mon = global::com.quavanex.catjsystem.catjsymonitor.CATMonitorMgr.Get("InternalServiceManager.WS");
		/// <summary>
		/// Identifier of the SSO server descriptor; the generic publish and unpublish passes skip
		/// it, and the SSO methods use it to look up the descriptor or build a fallback one.
		/// </summary>
		private const string SSO_SERVICE_DESCRIPTOR_ID = ("com:quavanex:plmsecssoserver:plmsecssosrvimpl:SSOServerImpl");
		/// <summary>
		/// Interface descriptor id passed to InterfaceDescriptor.getDescriptor when a fallback SSO
		/// descriptor has to be built.
		/// </summary>
		private const string SSO_INTERFACE_DESCRIPTOR_ID = ("urn:com:quavanex:PLMSecuritySSOServer:PLMSecSSOSrvInterfaces:SSOIServer");
		private const string SSO_DESCRIPTOR = ("Java Implementation of the Java SSOServer");
		private const string SSO_CLASS = ("com.quavanex.plmsecssoserver.plmsecssosrvimpl.SSOServerImpl");
		/// <summary>
		/// Identifier of the SSO administration descriptor; it is skipped and rebuilt in the same
		/// way as the SSO server id.
		/// </summary>
		private const string SSO_ADMIN_SERVICE_DESCRIPTOR_ID = ("com:quavanex:plmsecssoserver:plmsecssosrvimpl:SSOServerAdminImpl");
		private const string SSO_ADMIN_INTERFACE_DESCRIPTOR_ID = ("urn:com:quavanex:PLMSecuritySSOServer:PLMSecSSOSrvInterfaces:SSOIServerAdmin");
		private const string SSO_ADMIN_DESCRIPTOR = ("Java Implementation of the Administration service of the SSO Server");
		private const string SSO_ADMIN_CLASS = ("com.quavanex.plmsecssoserver.plmsecssosrvimpl.SSOServerImpl");
		/// <summary>
		/// Becomes true before setServiceDirectory runs, in initializeServiceDirectory and again
		/// inside setServiceDirectory, so once set, later initializeServiceDirectory calls do
		/// nothing, even if the first attempt threw.
		/// </summary>
		[com.ms.vjsharp.cor.JavaFlags(12)]
		public static bool _initDone = false;
		/// <summary>
		/// Initialize only if it's not done
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		[com.ms.vjsharp.cor.JavaFlags(44)]
		[com.ms.vjsharp.cor.JavaThrownExceptions("2;com/quavanex/catjwsinfra/ConfigurationException;com/quavanex/catjwsinfra/C" +
			"ATServiceException;")]
		public static void initializeServiceDirectory(com.quavanex.catjsystem.CATSession iSession)
		{
			// Holding the lock for the whole body means a second caller waits until the first has
			// finished setServiceDirectory, then sees _initDone true and returns.
			lock (classLock)
			{
				if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
					mon.traceText("InternalServiceManager.initializeServiceDirectory");
				// Runs the setup only once per process; a direct earlier call to
				// setServiceDirectory also sets the flag and so suppresses this one.
				if (!_initDone)
				{
					// The flag is set before the call, so an exception from setServiceDirectory
					// reaches the caller but the flag stays true.
					_initDone = true;
					setServiceDirectory(iSession);
				}
			}
		}
		/// <summary> This method sets the service directory as attribute to the service manager.
		/// If the "CATJWSServiceDirectory" is not set, the LocalServiceDirectory is created,
		/// so that external publishing can be done. If it refers to this server, a
		/// ServiceDirectory is used; otherwise a remote proxy is created.
		/// 
		/// </summary>
		/// <param name="iSession">the ServletSession
		/// </param>
		[com.ms.vjsharp.cor.JavaThrownExceptions("2;com/quavanex/catjwsinfra/ConfigurationException;com/quavanex/catjwsinfra/C" +
			"ATServiceException;")]
		public static void setServiceDirectory(com.quavanex.catjsystem.CATSession iSession)
		{
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("InternalServiceManager.setServiceDirectory");
			// Marks initialization done even when this method is called directly rather than
			// through initializeServiceDirectory.
			_initDone = true;
			// The singleton is cast to CATServiceManagerBase because both setServiceDirectory and
			// getTransport are called on that type below.
			com.quavanex.catjwsinfra.CATServiceManagerBase catservicemanager = (com.quavanex.catjwsinfra.CATServiceManagerBase)(System.Object)com.quavanex.catjwsinfra.CATServiceManager.getInstance();
			com.quavanex.catjwsinfra.directory.IServiceDirectory serviceDirectory = null;
			// The null default makes a missing setting distinguishable from a set one; null
			// selects the local master directory.
			System.String serviceDirectoryUri = iSession.getEnv().getValue("CATJWSServiceDirectory", null);
			// With no configured directory URI, this server acts as the master and keeps its own
			// LocalServiceDirectory.
			if (serviceDirectoryUri == null)
			{
				if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
					mon.traceText(("CATJWSServiceDirectory is not set, using LocalServiceDirectory"));
				//
				// this server instance is running as the master service directory
				//
				serviceDirectory = new com.quavanex.catjwsinfra.directory.impl.LocalServiceDirectory();
			}
			else
			{
				//
				// this server instance is running as a clone of a remote master service
				// directory
				//
				System.String serverName = (System.String) iSession.getProperty("HTTP.Server");
				// Both values are cast to String; together they form the URL this server is
				// reached at, used both for comparison here and for access points when publishing.
				System.String contextPath = (System.String) iSession.getProperty("HTTP.ContextPath");
				if (com.ms.vjsharp.lang.StringImpl.equals(serviceDirectoryUri, getServiceDirectoryUri(new java.lang.StringBuffer().append(serverName).append(contextPath).ToString())) || com.ms.vjsharp.lang.StringImpl.endsWith(serviceDirectoryUri, contextPath) && com.quavanex.catjsystem.CATServletManager.isHostAlias(com.ms.vjsharp.lang.StringImpl.substring(serviceDirectoryUri, 0, com.ms.vjsharp.lang.StringImpl.length(serviceDirectoryUri) - com.ms.vjsharp.lang.StringImpl.length(contextPath))))
				{
					if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
						mon.traceText(new java.lang.StringBuffer().append("CATJWSServiceDirectory").append(" is set,(").append(serviceDirectoryUri).append(") and is hosted here, using ServiceDirectory").ToString());
					// A hosted ServiceDirectory is used when the configured master is this server;
					// if neither test matches, serviceDirectory stays null and the remote proxy
					// branch below creates it.
					serviceDirectory = new com.quavanex.catjwsinfra.directory.impl.ServiceDirectory();
				}
			}
			//
			// using the remote service directory
			//
			if (serviceDirectory == null)
			{
				if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
					mon.traceText(new java.lang.StringBuffer().append("CATJWSServiceDirectory").append(" is set,(").append(serviceDirectoryUri).append(") and is hosted elsewhere, using RemoteProxy").ToString());
				//
				// create the "proxy" through the generic remote proxy
				//
				com.quavanex.catjwsinfra.InterfaceDescriptor iid = new com.quavanex.catjwsinfra.InterfaceDescriptor("CATServiceDirectory", java.lang.Class.FromType(typeof(com.quavanex.catjwsinfra.directory.IServiceDirectory)).getName(), null, null, null);
				System.String siteUrl = serviceDirectoryUri + "/servicerouter?service=CATServiceDirectory";
				// The proxy is created with the service manager's own transport and cast to
				// IServiceDirectory so the rest of the code treats remote and local directories
				// alike.
				serviceDirectory = (com.quavanex.catjwsinfra.directory.IServiceDirectory)com.quavanex.catjwsinfra.GenericRemoteProxy.createProxy(iid, siteUrl, catservicemanager.getTransport());
			}
			// Installs the chosen directory; addServices, removeServices and queryServices fetch
			// it back through getServiceDirectory on every call.
			catservicemanager.setServiceDirectory(serviceDirectory);
			// Registers a descriptor for the directory service itself, implemented by
			// ServiceDirectoryRedirector, whichever directory kind was chosen above.
			com.quavanex.catjwsinfra.ServiceDescriptor serviceDirectoryDescriptor = new com.quavanex.catjwsinfra.ServiceDescriptor("CATServiceDirectory", new com.quavanex.catjwsinfra.InterfaceDescriptor("CATServiceDirectory", java.lang.Class.FromType(typeof(com.quavanex.catjwsinfra.directory.IServiceDirectory)).getName(), null, null, null), "internal services management", java.lang.Class.FromType(typeof(com.quavanex.catjwsinfra.ServiceDirectoryRedirector)).getName(), com.quavanex.catjwsinfra.ServiceDescriptor.Language.JAVA_LANGUAGE, null, -1, false, null, null);
			com.quavanex.catjwsinfra.ServiceDescriptor.setServiceDirectory(serviceDirectoryDescriptor);
			// Only the local master is filled here; a hosted ServiceDirectory or a remote proxy
			// gets nothing published by this method.
			if (serviceDirectory is com.quavanex.catjwsinfra.directory.impl.LocalServiceDirectory)
			{
				//
				// publish the ServiceDirectory service
				//
				((com.quavanex.catjwsinfra.directory.impl.LocalServiceDirectory) serviceDirectory).unlock();
				// Publishing is bracketed by unlock and lock on the local directory; the generic
				// pass runs first and skips the two SSO descriptors, which the following call
				// publishes.
				InternalServiceManager.publishServices(iSession);
				// Publishes the SSO server and SSO administration services in a single addServices
				// call.
				InternalServiceManager.publishSSOWebServices(iSession);
				((com.quavanex.catjwsinfra.directory.impl.LocalServiceDirectory) serviceDirectory).@lock();
			}
		}
		/// <summary> This method publishes all Java services in the service directory.
		/// 
		/// </summary>
		/// <param name="iSession">the ServletSession to use
		/// </param>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
		public static void publishServices(com.quavanex.catjsystem.CATSession iSession)
		{
			// Access points are built from this server's own URL, so entries published here point
			// back at this instance's service router.
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("InternalServerManager.publishServices");
			System.String serverName = (System.String) iSession.getProperty("HTTP.Server");
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText(new java.lang.StringBuffer().append("HTTP.Server: ").append(serverName).ToString());
			System.String contextPath = (System.String) iSession.getProperty("HTTP.ContextPath");
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText(new java.lang.StringBuffer().append("HTTP.ContextPath").append(contextPath).ToString());
			// The base is the normalized server URL plus context path plus
			// "/servicerouter?service="; each service id is appended to it below.
			System.String accessPointBase = new java.lang.StringBuffer().append(getServiceDirectoryUri(new java.lang.StringBuffer().append(serverName).append(contextPath).ToString())).append("/servicerouter?service=").ToString();
			java.util.List list = new java.util.ArrayList();
			// readDescriptors supplies id-to-descriptor entries; services are published in the
			// order the map's key set iterates.
			java.util.Map descriptors = com.quavanex.catjwsinfra.ServiceDescriptor.readDescriptors();
			java.util.Set keys = descriptors.keySet();
			java.util.Iterator elements = keys.iterator();
			while (elements.hasNext())
			{
				System.Object descriptorId = elements.next();
				com.quavanex.catjwsinfra.ServiceDescriptor descriptor = (com.quavanex.catjwsinfra.ServiceDescriptor) descriptors.get(descriptorId);
				//
				// skip the sso service for it will be published later in another method
				//
				if (com.ms.vjsharp.lang.StringImpl.equals(descriptor.getId(), SSO_SERVICE_DESCRIPTOR_ID))
					continue;
				//
				// skip the admin sso service for it will be published later in another method
				//
				if (com.ms.vjsharp.lang.StringImpl.equals(descriptor.getId(), SSO_ADMIN_SERVICE_DESCRIPTOR_ID))
					continue;
				// Drops Java services whose implementation class cannot be loaded; descriptors in
				// other languages pass unchecked.
				if (!com.quavanex.catjwsinfra.InternalServiceManager.verifyJavaImplementation(descriptor))
					continue;
				java.util.Hashtable categories = descriptor.getCategories();
				java.util.Enumeration names = categories.keys();
				// The array is sized from the category table and filled from its key enumeration,
				// so each name/value pair becomes one CategorizationInfo, in Hashtable enumeration
				// order.
				com.quavanex.catjwsinfra.directory.CategorizationInfo[] result = new com.quavanex.catjwsinfra.directory.CategorizationInfo[categories.size()];
				System.Int32 count = 0;
				while (names.hasMoreElements())
				{
					System.String name = (System.String) names.nextElement();
					System.String value = (System.String) categories.get(name);
					com.quavanex.catjwsinfra.directory.CategorizationInfo categorization = new com.quavanex.catjwsinfra.directory.CategorizationInfo();
					categorization.setName(name);
					categorization.setValue(value);
					result[count++] = categorization;
				}
				com.quavanex.catjwsinfra.directory.InterfaceInfo iinfo = new com.quavanex.catjwsinfra.directory.InterfaceInfo();
				iinfo.setInterfaceId(descriptor.getInterfaceDescriptor().getId());
				com.quavanex.catjwsinfra.directory.ServiceInfo serviceInfo = new com.quavanex.catjwsinfra.directory.ServiceInfo();
				// Colons in the descriptor id are replaced by '!' in the access point. Example: id
				// "a:b:c" gives "...servicerouter?service=a!b!c".
				serviceInfo.setAccessPoint(new java.lang.StringBuffer().append(accessPointBase).append(com.ms.vjsharp.lang.StringImpl.replace(descriptor.getId(), ':', '!')).ToString());
				serviceInfo.setCategorization(result);
				// A null description is published as an empty string.
				serviceInfo.setDescription((System.Object) descriptor.getDescription() != null?descriptor.getDescription():"");
				serviceInfo.setInterface(iinfo);
				serviceInfo.setServiceId(descriptor.getId());
				list.add(serviceInfo);
			}
			// The directory is called only when at least one service qualified; with an empty list
			// only a trace message is written.
			if (list.size() > 0)
			{
				System.Int32 length = list.size();
				com.quavanex.catjwsinfra.directory.ServiceInfo[] services = new com.quavanex.catjwsinfra.directory.ServiceInfo[length];
				list.toArray(services);
				addServices(iSession, services);
			}
			else if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("Nothing to publish");
		}
		/// <summary> This method publishes the Java SSO web services.
		/// 
		/// </summary>
		/// <param name="iSession">the ServletSession to use
		/// </param>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
		public static void publishSSOWebServices(com.quavanex.catjsystem.CATSession iSession)
		{
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("InternalServerManager.publishSSOWebServices");
			System.String serverName = (System.String) iSession.getProperty("HTTP.Server");
			System.String contextPath = (System.String) iSession.getProperty("HTTP.ContextPath");
			System.String accessPointBase = new java.lang.StringBuffer().append(getServiceDirectoryUri(new java.lang.StringBuffer().append(serverName).append(contextPath).ToString())).append("/servicerouter?service=").ToString();
			// Looks up the SSO descriptor first; if the loaded descriptors lack it, one is built
			// from the constants and stored in _idToDescriptorMap so later lookups by id find the
			// same object.
			com.quavanex.catjwsinfra.ServiceDescriptor ssoServiceDescriptor = com.quavanex.catjwsinfra.ServiceDescriptor.getDescriptorById(SSO_SERVICE_DESCRIPTOR_ID);
			if (ssoServiceDescriptor == null)
			{
				// The fallback descriptor is a Java service with an empty category table, so its
				// published entry carries no categorization.
				ssoServiceDescriptor = new com.quavanex.catjwsinfra.ServiceDescriptor(SSO_SERVICE_DESCRIPTOR_ID, com.quavanex.catjwsinfra.InterfaceDescriptor.getDescriptor(SSO_INTERFACE_DESCRIPTOR_ID), SSO_DESCRIPTOR, SSO_CLASS, com.quavanex.catjwsinfra.ServiceDescriptor.Language.JAVA_LANGUAGE, null, -1, false, new java.util.Hashtable(), null);
				com.quavanex.catjwsinfra.ServiceDescriptor._idToDescriptorMap.put(SSO_SERVICE_DESCRIPTOR_ID, ssoServiceDescriptor);
			}
			// Same lookup-or-create step for the SSO administration descriptor, which is also
			// built with SSO_CLASS as its implementation.
			com.quavanex.catjwsinfra.ServiceDescriptor ssoAdminServiceDescriptor = com.quavanex.catjwsinfra.ServiceDescriptor.getDescriptorById(SSO_ADMIN_SERVICE_DESCRIPTOR_ID);
			if (ssoAdminServiceDescriptor == null)
			{
				ssoAdminServiceDescriptor = new com.quavanex.catjwsinfra.ServiceDescriptor(SSO_ADMIN_SERVICE_DESCRIPTOR_ID, com.quavanex.catjwsinfra.InterfaceDescriptor.getDescriptor(SSO_ADMIN_INTERFACE_DESCRIPTOR_ID), SSO_ADMIN_DESCRIPTOR, SSO_CLASS, com.quavanex.catjwsinfra.ServiceDescriptor.Language.JAVA_LANGUAGE, null, -1, false, new java.util.Hashtable(), null);
				com.quavanex.catjwsinfra.ServiceDescriptor._idToDescriptorMap.put(SSO_ADMIN_SERVICE_DESCRIPTOR_ID, ssoAdminServiceDescriptor);
			}
			//
			// check that available implementations can be instantiated
			//
			if (!com.quavanex.catjwsinfra.InternalServiceManager.verifyJavaImplementation(ssoServiceDescriptor))
				return ;
			// Both implementations must load; if either fails, the method returns and neither SSO
			// service is published.
			if (!com.quavanex.catjwsinfra.InternalServiceManager.verifyJavaImplementation(ssoAdminServiceDescriptor))
				return ;
			// Categories are converted exactly as in publishServices.
			java.util.Hashtable categories = ssoServiceDescriptor.getCategories();
			java.util.Enumeration names = categories.keys();
			com.quavanex.catjwsinfra.directory.CategorizationInfo[] result = new com.quavanex.catjwsinfra.directory.CategorizationInfo[categories.size()];
			System.Int32 count = 0;
			while (names.hasMoreElements())
			{
				System.String name = (System.String) names.nextElement();
				System.String value = (System.String) categories.get(name);
				com.quavanex.catjwsinfra.directory.CategorizationInfo categorization = new com.quavanex.catjwsinfra.directory.CategorizationInfo();
				categorization.setName(name);
				categorization.setValue(value);
				result[count++] = categorization;
			}
			com.quavanex.catjwsinfra.directory.InterfaceInfo iinfo = new com.quavanex.catjwsinfra.directory.InterfaceInfo();
			iinfo.setInterfaceId(ssoServiceDescriptor.getInterfaceDescriptor().getId());
			com.quavanex.catjwsinfra.directory.ServiceInfo serviceInfo = new com.quavanex.catjwsinfra.directory.ServiceInfo();
			serviceInfo.setAccessPoint(new java.lang.StringBuffer().append(accessPointBase).append(com.ms.vjsharp.lang.StringImpl.replace(ssoServiceDescriptor.getId(), ':', '!')).ToString());
			serviceInfo.setCategorization(result);
			serviceInfo.setDescription(ssoServiceDescriptor.getDescription());
			serviceInfo.setInterface(iinfo);
			serviceInfo.setServiceId(ssoServiceDescriptor.getId());
			java.util.Hashtable categoriesSso = ssoAdminServiceDescriptor.getCategories();
			java.util.Enumeration namesSso = categoriesSso.keys();
			// The result array is replaced and count reset to zero for the administration service;
			// without the reset, indexing would start past the end of the new array.
			result = new com.quavanex.catjwsinfra.directory.CategorizationInfo[categoriesSso.size()];
			count = 0;
			while (namesSso.hasMoreElements())
			{
				System.String name = (System.String) namesSso.nextElement();
				System.String value = (System.String) categoriesSso.get(name);
				com.quavanex.catjwsinfra.directory.CategorizationInfo categorization = new com.quavanex.catjwsinfra.directory.CategorizationInfo();
				categorization.setName(name);
				categorization.setValue(value);
				result[count++] = categorization;
			}
			com.quavanex.catjwsinfra.directory.InterfaceInfo interfaceInfoSso = new com.quavanex.catjwsinfra.directory.InterfaceInfo();
			interfaceInfoSso.setInterfaceId(ssoAdminServiceDescriptor.getInterfaceDescriptor().getId());
			com.quavanex.catjwsinfra.directory.ServiceInfo serviceInfoSso = new com.quavanex.catjwsinfra.directory.ServiceInfo();
			serviceInfoSso.setAccessPoint(new java.lang.StringBuffer().append(accessPointBase).append(com.ms.vjsharp.lang.StringImpl.replace(ssoAdminServiceDescriptor.getId(), ':', '!')).ToString());
			serviceInfoSso.setCategorization(result);
			serviceInfoSso.setDescription(ssoAdminServiceDescriptor.getDescription());
			serviceInfoSso.setInterface(interfaceInfoSso);
			serviceInfoSso.setServiceId(ssoAdminServiceDescriptor.getId());
			// Both entries go to the directory in one call, the SSO server first.
			com.quavanex.catjwsinfra.directory.ServiceInfo[] serviceInfos = new com.quavanex.catjwsinfra.directory.ServiceInfo[]{serviceInfo, serviceInfoSso};
			com.quavanex.catjwsinfra.InternalServiceManager.addServices(iSession, serviceInfos);
		}
		/// <summary> This method unpublishes all Java services from the service directory.
		/// 
		/// </summary>
		/// <param name="iSession">the ServletSession to use
		/// </param>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
		public static void unpublishServices(com.quavanex.catjsystem.CATSession iSession)
		{
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("InternalServerManager.unpublishServices");
			// Collects only ids; removal needs no access point or categories.
			java.util.List serviceIds = new java.util.ArrayList();
			java.util.Map descriptors = com.quavanex.catjwsinfra.ServiceDescriptor.readDescriptors();
			java.util.Set collection = descriptors.keySet();
			java.util.Iterator elements = collection.iterator();
			while (elements.hasNext())
			{
				System.Object descriptorId = elements.next();
				com.quavanex.catjwsinfra.ServiceDescriptor descriptor = (com.quavanex.catjwsinfra.ServiceDescriptor) descriptors.get(descriptorId);
				//
				// skip the sso service for it will be unpublished in another method
				//
				if (com.ms.vjsharp.lang.StringImpl.equals(descriptor.getId(), SSO_SERVICE_DESCRIPTOR_ID))
					continue;
				//
				// skip the admin sso service for it will be unpublished in another method
				//
				if (com.ms.vjsharp.lang.StringImpl.equals(descriptor.getId(), SSO_ADMIN_SERVICE_DESCRIPTOR_ID))
					continue;
				// Uses the same filter as publishServices, so the services removed are those whose
				// implementations currently load, not necessarily the ones published earlier.
				if (!com.quavanex.catjwsinfra.InternalServiceManager.verifyJavaImplementation(descriptor))
					continue;
				serviceIds.add(descriptor.getId());
			}
			// removeServices is called only for a non-empty id list; otherwise only a trace
			// message is written.
			if (serviceIds.size() > 0)
			{
				System.String[] services;
				services = new System.String[serviceIds.size()];
				serviceIds.toArray(services);
				removeServices(iSession, services);
			}
			else if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("Nothing to unpublish");
		}
		/// <summary> This method unpublishes the Java SSO web services.
		/// 
		/// </summary>
		/// <param name="iSession">the ServletSession to use
		/// </param>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
		public static void unpublishSSOWebServices(com.quavanex.catjsystem.CATSession iSession)
		{
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("InternalServerManager.unpublishSSOWebServices");
			// Ensures both SSO descriptors exist, creating and storing fallback ones if needed, so
			// the implementation check below has something to examine.
			com.quavanex.catjwsinfra.ServiceDescriptor ssoServiceDescriptor = com.quavanex.catjwsinfra.ServiceDescriptor.getDescriptorById(SSO_SERVICE_DESCRIPTOR_ID);
			if (ssoServiceDescriptor == null)
			{
				ssoServiceDescriptor = new com.quavanex.catjwsinfra.ServiceDescriptor(SSO_SERVICE_DESCRIPTOR_ID, com.quavanex.catjwsinfra.InterfaceDescriptor.getDescriptor(SSO_INTERFACE_DESCRIPTOR_ID), SSO_DESCRIPTOR, SSO_CLASS, com.quavanex.catjwsinfra.ServiceDescriptor.Language.JAVA_LANGUAGE, null, -1, false, new java.util.Hashtable(), null);
				com.quavanex.catjwsinfra.ServiceDescriptor._idToDescriptorMap.put(SSO_SERVICE_DESCRIPTOR_ID, ssoServiceDescriptor);
			}
			com.quavanex.catjwsinfra.ServiceDescriptor ssoAdminServiceDescriptor = com.quavanex.catjwsinfra.ServiceDescriptor.getDescriptorById(SSO_ADMIN_SERVICE_DESCRIPTOR_ID);
			if (ssoAdminServiceDescriptor == null)
			{
				ssoAdminServiceDescriptor = new com.quavanex.catjwsinfra.ServiceDescriptor(SSO_ADMIN_SERVICE_DESCRIPTOR_ID, com.quavanex.catjwsinfra.InterfaceDescriptor.getDescriptor(SSO_ADMIN_INTERFACE_DESCRIPTOR_ID), SSO_ADMIN_DESCRIPTOR, SSO_CLASS, com.quavanex.catjwsinfra.ServiceDescriptor.Language.JAVA_LANGUAGE, null, -1, false, new java.util.Hashtable(), null);
				com.quavanex.catjwsinfra.ServiceDescriptor._idToDescriptorMap.put(SSO_ADMIN_SERVICE_DESCRIPTOR_ID, ssoAdminServiceDescriptor);
			}
			//
			// check that available implementations can be instantiated
			//
			if (!com.quavanex.catjwsinfra.InternalServiceManager.verifyJavaImplementation(ssoServiceDescriptor))
				return ;
			// As with publishing, removal happens only if both implementations load.
			if (!com.quavanex.catjwsinfra.InternalServiceManager.verifyJavaImplementation(ssoAdminServiceDescriptor))
				return ;
			// Removal is by the fixed ids, not by anything read from the descriptors.
			System.String[] services = new System.String[]{SSO_SERVICE_DESCRIPTOR_ID, SSO_ADMIN_SERVICE_DESCRIPTOR_ID};
			com.quavanex.catjwsinfra.InternalServiceManager.removeServices(iSession, services);
		}
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
		private static void addServices(com.quavanex.catjsystem.CATSession iSession, com.quavanex.catjwsinfra.directory.ServiceInfo[] serviceInfos)
		{
			// A new login object per call, so its once-only login and proxyLogin flags start false
			// for each directory operation.
			com.quavanex.catjwsinfra.InternalServiceManager.InternalServiceManagerLogin login = new com.quavanex.catjwsinfra.InternalServiceManager.InternalServiceManagerLogin(iSession);
			// Registered before the directory call so authentication challenges raised during it
			// can reach this session's settings; the finally block unregisters it even when the
			// call throws.
			login.registerLogin();
			try
			{
				((com.quavanex.catjwsinfra.CATServiceManagerBase) (System.Object) com.quavanex.catjwsinfra.CATServiceManager.getInstance()).getServiceDirectory().addServices(serviceInfos);
			}
			finally
			{
				login.unregisterLogin();
			}
		}
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
		private static void removeServices(com.quavanex.catjsystem.CATSession iSession, System.String[] services)
		{
			// Same register, call, unregister pattern as addServices, applied to removal by id.
			com.quavanex.catjwsinfra.InternalServiceManager.InternalServiceManagerLogin login = new com.quavanex.catjwsinfra.InternalServiceManager.InternalServiceManagerLogin(iSession);
			login.registerLogin();
			try
			{
				((com.quavanex.catjwsinfra.CATServiceManagerBase) (System.Object) com.quavanex.catjwsinfra.CATServiceManager.getInstance()).getServiceDirectory().removeServices(services);
			}
			finally
			{
				login.unregisterLogin();
			}
		}
		/// <summary>
		/// Returns whatever the current directory's queryServices returns for the given categories,
		/// with the same per-call login registered around it.
		/// </summary>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
		public static com.quavanex.catjwsinfra.directory.ServiceInfo[] queryServices(com.quavanex.catjsystem.CATSession iSession, com.quavanex.catjwsinfra.directory.CategorizationInfo[] categories)
		{
			com.quavanex.catjwsinfra.InternalServiceManager.InternalServiceManagerLogin login = new com.quavanex.catjwsinfra.InternalServiceManager.InternalServiceManagerLogin(iSession);
			login.registerLogin();
			try
			{
				return ((com.quavanex.catjwsinfra.CATServiceManagerBase) (System.Object) com.quavanex.catjwsinfra.CATServiceManager.getInstance()).getServiceDirectory().queryServices(categories);
			}
			finally
			{
				login.unregisterLogin();
			}
		}
		/// <summary>
		/// In the case of Java services, verify that the implementation class can be loaded.
		/// If invalid, skip the service
		/// </summary>
		[com.ms.vjsharp.cor.JavaFlags(26)]
		private static bool verifyJavaImplementation(com.quavanex.catjwsinfra.ServiceDescriptor descriptor)
		{
			// Defaults to true, so descriptors that are not Java are always accepted.
			bool okToPublish = true;
			if (descriptor.getLanguage().Equals(com.quavanex.catjwsinfra.ServiceDescriptor.Language.JAVA_LANGUAGE))
			{
				try
				{
					// Class.forName only loads the implementation class by name; no instance is
					// created.
					java.lang.Class.forName(descriptor.getImplementation());
				}
				catch (System.Exception)
				{
					// Any exception from loading marks the descriptor as not publishable; it is
					// traced, not rethrown.
					if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
						mon.traceText(new java.lang.StringBuffer().append("Implementation of ").append(descriptor.getId()).append(" cannot be instantiated; skipped").ToString());
					okToPublish = false;
				}
			}
			return okToPublish;
		}
		public static System.String getServiceDirectoryUri(System.String uri)
		{
			// Rewrites a URL to use the host name found by a reverse lookup of its host, so this
			// server's own address compares equal to the configured directory URI even when
			// written with a short name or localhost.
			com.quavanex.catjsystem.CATParsedURL parsedUrl = new com.quavanex.catjsystem.CATParsedURL(uri);
			// The host is lowercased so the comparisons below do not depend on case.
			System.String hostName = com.ms.vjsharp.lang.StringImpl.toLowerCase(parsedUrl.getHost());
			try
			{
				// localhost is replaced by the local machine's own host name before resolving.
				if (com.ms.vjsharp.lang.StringImpl.equals("localhost", hostName))
					hostName = com.ms.vjsharp.lang.StringImpl.toLowerCase(java.net.InetAddress.getLocalHost().getHostName());
				// Forward-resolves the host to an IP address, then resolves that address back to a
				// name.
				java.net.InetAddress inetAddress = java.net.InetAddress.getByName(hostName);
				System.String ip = inetAddress.getHostAddress();
				java.net.InetAddress byIpAddr = java.net.InetAddress.getByName(ip);
				System.String name = com.ms.vjsharp.lang.StringImpl.toLowerCase(byIpAddr.getHostName());
				// The URL is rebuilt only when the reverse-resolved name starts with the original
				// host. Example: "srv1" resolving back to "srv1.corp.local" gives a URL with the
				// longer name; any other name leaves the URL unchanged.
				if (com.ms.vjsharp.lang.StringImpl.startsWith(name, hostName))
				{
					//
					// use the host name resolved from the IP address
					// and set it into the url
					//
					System.String protocol = com.ms.vjsharp.lang.StringImpl.toLowerCase(parsedUrl.getProtocol());
					System.Int32 port = parsedUrl.getPort();
					System.String path = parsedUrl.getPath();
					java.lang.StringBuffer sb = new java.lang.StringBuffer();
					sb.append(protocol).append("://").append(name);
					if (com.ms.vjsharp.lang.StringImpl.equals(protocol, "http") && port != 80 || com.ms.vjsharp.lang.StringImpl.equals(protocol, "https") && port != 443)
						sb.append(':').append(port);
					sb.append(path);
					return sb.ToString();
				}
			}
			catch (java.net.UnknownHostException unknownHost)
			{
				// An unresolvable host is only traced, and the original URL is returned below.
				if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
					mon.traceException("InternalServiceManager", unknownHost);
			}
			catch (System.Exception e)
			{
				// Any other exception is wrapped as a Throwable only so it can be traced; it is
				// not rethrown.
				java.lang.Throwable throwable = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e);
				if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
					mon.traceException("InternalServiceManager", throwable);
			}
			//
			// Otherwise use the servlet Url
			//
			return uri;
		}
		public InternalServiceManager()
		{
		}
		/// <summary> 
		/// Used internaly. It is the callback to the provider for authentication.
		/// </summary>
		[com.ms.vjsharp.cor.JavaFlags(42)]
		[com.ms.vjsharp.cor.JavaInterfaces("1;com/quavanex/catjsystem/CATILogin;")]
		private class InternalServiceManagerLogin : com.quavanex.catjsystem.CATILogin
		{
			/// <summary> Session
			/// </summary>
			[com.ms.vjsharp.cor.JavaFlags(0)]
			public com.quavanex.catjsystem.CATSession _session;
			/// <summary> Login called flag
			/// </summary>
			[com.ms.vjsharp.cor.JavaFlags(0)]
			public bool loginCalled = false;
			/// <summary> Proxy login called flag
			/// </summary>
			[com.ms.vjsharp.cor.JavaFlags(0)]
			public bool proxyLoginCalled = false;
			///<summary>Constructor of the <CODE>InternalServiceManagerLogin</CODE> used to manage authentication request.
			///</summary><param name="iSession">The session to use </param>
			public InternalServiceManagerLogin(com.quavanex.catjsystem.CATSession iSession)
			{
				// The session is kept so both callbacks can read user and password settings from
				// its environment when a challenge arrives.
				_session = iSession;
			}
			/// <summary>
			/// Register the login
			/// </summary>
			public virtual void registerLogin()
			{
				// Adds this object to CATLogin's callbacks; the manager methods above always pair
				// this with unregisterLogin in a finally block.
				com.quavanex.catjsystem.CATLogin.register(this);
			}
			/// <summary>
			/// Unregister the login
			/// </summary>
			public virtual void unregisterLogin()
			{
				com.quavanex.catjsystem.CATLogin.unregister(this);
			}
			/// <summary>
			/// Defines the signature of the login callback associated to a http request
			/// in case of an authentication challenge.
			/// Prerequisite : The session must have been initialized in the constructor.
			/// The ServiceDirectoryRemoteSettings should be defined in the env with :
			///  - The ServiceDirectoryRemoteUsr value.
			///  - The ServiceDirectoryRemotePwd value.
			///  The user and password must be cyphered in base 64 
			/// </summary>
			public virtual System.String[] login(System.String header)
			{
				// A null result means no credentials are offered for this challenge.
				System.String[] result = null;
				if (com.quavanex.catjwsinfra.InternalServiceManager.mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				{
					com.quavanex.catjwsinfra.InternalServiceManager.mon.traceEntry("InternalServerManager.login", new System.Object[] { header });
				}
				//
				// Only call the login callback once per login object.
				// This enforce the authentication of the ServiceDirectory client.
				//
				if (!loginCalled)
				{
					// The flag is set before the settings are read, so a second challenge on the
					// same object returns null even if the first produced no header.
					loginCalled = true;
					com.quavanex.catjsystem.catjsyenv.CATEnvironment env = _session.getEnv();
					// Without an environment, no credentials can be read and the result stays
					// null.
					if (env != null)
					{
						try
						{
							com.quavanex.catjsystem.CATSetting setting = new com.quavanex.catjsystem.CATSetting(env, true);
							System.String usr, pwd;
							// Both values come from the ServiceDirectoryRemoteSettings section,
							// trimmed, with an empty default when missing.
							usr = com.ms.vjsharp.lang.StringImpl.trim(setting.getString("ServiceDirectoryRemoteSettings", "ServiceDirectoryRemoteUsr", ""));
							pwd = com.ms.vjsharp.lang.StringImpl.trim(setting.getString("ServiceDirectoryRemoteSettings", "ServiceDirectoryRemotePwd", ""));
							// A header is built only when both user and password are non-empty
							// after trimming.
							if (com.ms.vjsharp.lang.StringImpl.length(usr) > 0 && com.ms.vjsharp.lang.StringImpl.length(pwd) > 0)
							{
								//
								// We should cyphered the password, with base64, since setting won't cyphere it.
								//
								pwd = com.ms.vjsharp.lang.StringImpl.createString(com.quavanex.catjsystem.catjsyxmlparser.Util.base64(pwd));
								//
								// Encode the user and password with base 64.
								//
								java.lang.StringBuffer sb = new java.lang.StringBuffer();
								// Builds "user:password", with the password already passed through
								// the string overload of Util.base64, then base64-encodes the
								// bytes of the whole string for HTTP Basic authentication.
								sb.append(usr).append(':').append(pwd);
								System.String encoded = com.quavanex.catjsystem.catjsyxmlparser.Util.base64(com.ms.vjsharp.lang.StringImpl.getBytes(sb.ToString()));
								result = new System.String[1];
								// Returns one complete header line, name included, as the only
								// array element.
								result[0] = new java.lang.StringBuffer().append("Authorization: Basic ").append(encoded).ToString();
							}
						}
						catch (com.quavanex.catjsystem.catjsysetting.CATSettingException settingException)
						{
							// A settings error is traced and the callback returns null, so no
							// credentials are offered.
							if (com.quavanex.catjwsinfra.InternalServiceManager.mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
								com.quavanex.catjwsinfra.InternalServiceManager.mon.traceException("InternalServerManager.login", settingException);
						}
					}
				}
				if (com.quavanex.catjwsinfra.InternalServiceManager.mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
					com.quavanex.catjwsinfra.InternalServiceManager.mon.traceExit("InternalServerManager.login", (result != null?"Authorization: Basic ****":null));
				return result;
			}
			/// <summary>
			/// Defines the signature of the login callback associated to a http request
			/// in case of a proxy authentication challenge.
			/// Prerequisite : The session must have been initialized in the constructor.
			/// The ProxyConfig should be defined in the env with :
			///  - The ServiceDirectoryProxyUsr value.
			///  - The ServiceDirectoryProxyPwd value.
			///  The user and password must be cyphered in base 64 
			/// </summary>
			public virtual System.String[] proxyLogin(System.String header)
			{
				// Works like login, but reads the ProxyConfig section, answers proxy challenges
				// with a Proxy-Authorization header, and uses its own once-only flag.
				System.String[] result = null;
				if (com.quavanex.catjwsinfra.InternalServiceManager.mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				{
					com.quavanex.catjwsinfra.InternalServiceManager.mon.traceEntry("InternalServerManager.proxyLogin", new System.Object[] { header });
				}
				//
				// Only call the proxy login callback once per login object.
				// This enforce the authentication of the ServiceDirectory client.
				//
				if (!proxyLoginCalled)
				{
					// Set before reading settings, so each login object answers at most one proxy
					// challenge with credentials.
					proxyLoginCalled = true;
					com.quavanex.catjsystem.catjsyenv.CATEnvironment env = _session.getEnv();
					if (env != null)
					{
						try
						{
							com.quavanex.catjsystem.CATSetting setting = new com.quavanex.catjsystem.CATSetting(env, true);
							System.String usr, pwd;
							// User and password come from the ServiceDirectoryProxyUsr and
							// ServiceDirectoryProxyPwd entries of ProxyConfig, trimmed, and empty
							// when missing.
							usr = com.ms.vjsharp.lang.StringImpl.trim(setting.getString("ProxyConfig", "ServiceDirectoryProxyUsr", ""));
							pwd = com.ms.vjsharp.lang.StringImpl.trim(setting.getString("ProxyConfig", "ServiceDirectoryProxyPwd", ""));
							if (com.ms.vjsharp.lang.StringImpl.length(usr) > 0 && com.ms.vjsharp.lang.StringImpl.length(pwd) > 0)
							{
								//
								// We should cyphered the password, with base64, since setting won't cyphere it.
								//
								pwd = com.ms.vjsharp.lang.StringImpl.createString(com.quavanex.catjsystem.catjsyxmlparser.Util.base64(pwd));
								//
								// Encode the user and password with base 64.
								//
								java.lang.StringBuffer sb = new java.lang.StringBuffer();
								sb.append(usr).append(':').append(pwd);
								System.String encoded = com.quavanex.catjsystem.catjsyxmlparser.Util.base64(com.ms.vjsharp.lang.StringImpl.getBytes(sb.ToString()));
								result = new System.String[1];
								// Same encoding as login, with the Proxy-Authorization header
								// name.
								result[0] = new java.lang.StringBuffer().append("Proxy-Authorization: Basic ").append(encoded).ToString();
							}
						}
						catch (com.quavanex.catjsystem.catjsysetting.CATSettingException settingException)
						{
							if (com.quavanex.catjwsinfra.InternalServiceManager.mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
								com.quavanex.catjwsinfra.InternalServiceManager.mon.traceException("InternalServerManager.login", settingException);
						}
					}
				}
				if (com.quavanex.catjwsinfra.InternalServiceManager.mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
					com.quavanex.catjwsinfra.InternalServiceManager.mon.traceExit("InternalServerManager.proxyLogin", (result != null?"Proxy-Authorization: Basic ****":null));
				return result;
			}
			[com.ms.vjsharp.cor.JavaFlags(4227077)]
			[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
			public virtual System.Object MemberwiseClone()
			{
				com.ms.vjsharp.lang.ObjectImpl.clone(this);
				return base.MemberwiseClone();
			}
			[com.ms.vjsharp.cor.JavaFlags(4227073)]
			public override System.String ToString()
			{
				return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
			}
		}
		[com.ms.vjsharp.cor.JavaFlags(4227077)]
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		public virtual System.Object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
		[com.ms.vjsharp.cor.JavaFlags(4227073)]
		public override System.String ToString()
		{
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
	}
}
