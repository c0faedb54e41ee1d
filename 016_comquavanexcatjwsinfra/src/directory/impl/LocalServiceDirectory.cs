namespace com.quavanex.catjwsinfra.directory.impl
{
	using CategorizationInfo = com.quavanex.catjwsinfra.directory.CategorizationInfo;
	using IServiceDirectory = com.quavanex.catjwsinfra.directory.IServiceDirectory;
	using ServiceInfo = com.quavanex.catjwsinfra.directory.ServiceInfo;
	
	/// <summary>
	/// Class used to build a local service directory.
	/// Services can be added or removed and queried by their unique Id.
	/// If a local service directory is used, the implementation using such
	/// a LocalServiceDirectory will be allowed to run only on that same machine.
	/// </summary>
	public class LocalServiceDirectory : IServiceDirectory
	{
		// Static
		
		private static java.util.Map serviceId2serviceInfo = new java.util.HashMap();
		/// <summary>
		/// This flag is static, so lock and unlock act on every instance together.
		/// </summary>
		private static bool _locked;
		
		/// <summary>
		/// Adds a list of services to the directory.
		/// If one of the service is already present, it is updated.
		/// </summary>
		/// <param name="services">The ServiceInfo's to add/update</param>
		/// <throws>  com.quavanex.catjwsinfra.CATServiceException </throws>
		public virtual void  addServices(ServiceInfo[] services)
		{
			// The flag is read outside the synchronized block, so a lock set during an add does
			// not stop it.
			if (_locked)
				throw new com.quavanex.catjwsinfra.CATServiceException(new java.lang.IllegalStateException("LocalServiceDirectory may not be changed"));
			// The shared static map is used as the monitor for all readers and writers.
			lock (serviceId2serviceInfo)
			{
				if (services != null)
				{
					// An entry with an existing id replaces the one before it; within one array,
					// the later entry wins.
					for (int i = 0; i < services.Length; i++)
						serviceId2serviceInfo.put(services[i].getServiceId(), services[i]);
				}
			}
		}
		
		/// <summary>
		/// Queries the directory for a specific ServiceInfo identified by its Id.
		/// If no ServiceInfo matches the Id, null is returned.
		/// </summary>
		/// <param name="serviceId">The serviceId we're looking for</param>
		/// <returns>The associated ServiceInfo</returns>
		/// <throws>  com.quavanex.catjwsinfra.CATServiceException </throws>
		public virtual ServiceInfo queryService(System.String serviceId)
		{
			// This read is not done under the map's monitor, unlike the other methods.
			return (ServiceInfo) serviceId2serviceInfo.get(serviceId);
		}
		
		/// <summary>
		/// Queries the directory for a list of ServiceInfo's identified by their
		/// categorizations.
		/// The categorizations for each service must contain all the categorizations
		/// which are passed as parameters :
		/// each service found must contain all the categorizations
		/// but it can also contain other categorizations.
		/// </summary>
		/// <param name="categorizations">An array of CategorizationInfo
		/// used as the criteria to use</param>
		/// <returns>An array of ServiceInfo</returns>
		/// <throws>  com.quavanex.catjwsinfra.CATServiceException </throws>
		public virtual ServiceInfo[] queryServices(CategorizationInfo[] categorizations)
		{
			// Rule: a service matches only if every criterion is found in its own list, and extra
			// entries on the service are ignored. An empty criteria array matches every service.
			lock (serviceId2serviceInfo)
			{
				java.util.List found = new java.util.ArrayList();
				java.util.Set serviceIds = serviceId2serviceInfo.keySet();
				java.util.Iterator it = serviceIds.iterator();
				while (it.hasNext())
				{
					System.String serviceId = (System.String) it.next();
					ServiceInfo service = (ServiceInfo) serviceId2serviceInfo.get(serviceId);
					CategorizationInfo[] serviceCategorizations = service.getCategorization();
					// The value starts true, so with no criteria the inner loops never run and the
					// service is kept.
					bool serviceMatchsCriterias = true;
					for (int i = 0; i < categorizations.Length; i++)
					{
						// The value is reset for each criterion, so the service must match all of
						// them, not just one.
						serviceMatchsCriterias = false;
						for (int j = 0; serviceCategorizations != null && j < serviceCategorizations.Length; j++)
						{
							if (serviceCategorizations[j].getName().Equals(categorizations[i].getName()) && serviceCategorizations[j].getValue().Equals(categorizations[i].getValue()))
							{
								serviceMatchsCriterias = true;
								break;
							}
						}
						// The first criterion with no match stops the checks on this service.
						if (!serviceMatchsCriterias)
						{
							break;
						}
					}
					if (serviceMatchsCriterias)
						found.add(service);
				}
				
				// A fresh typed array is sized to the hits; with none it is empty, never null.
				ServiceInfo[] services = new ServiceInfo[found.size()];
				found.toArray(services);
				return services;
			}
		}
		
		/// <summary>
		/// Removes a list of services from the directory.
		/// </summary>
		/// <param name="serviceIds">An array of service ids to remove</param>
		/// <throws>  com.quavanex.catjwsinfra.CATServiceException </throws>
		public virtual void  removeServices(System.String[] serviceIds)
		{
			// Unlike addServices, a null array is not guarded here and throws when Length is read.
			if (_locked)
				throw new com.quavanex.catjwsinfra.CATServiceException(new java.lang.IllegalStateException("LocalServiceDirectory may not be changed"));
			lock (serviceId2serviceInfo)
			{
				// Removing an id that is not present changes nothing.
				for (int i = 0; i < serviceIds.Length; i++)
					serviceId2serviceInfo.remove(serviceIds[i]);
			}
		}
		
		public virtual void  unlock()
		{
			_locked = false;
		}
		
		public virtual void  @lock()
		{
			_locked = true;
		}
	}
}
