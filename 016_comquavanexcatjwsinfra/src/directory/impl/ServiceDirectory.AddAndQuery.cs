/*
 * Writes services to the two directory tables and reads them back, each method using a connection
 * from getConnection. addServices validates its input with check, then for each service deletes
 * the CATEGORY and SERVICES rows for that id before inserting new ones, so adding an id again
 * replaces the earlier entry. queryServices goes through the SERVICES rows and keeps an id only if
 * each requested categorization has a matching CATEGORY row. For each kept id, getServiceInfo
 * rebuilds the full record, and the record is returned only if pingService reports its access
 * point alive.
 */
namespace com.quavanex.catjwsinfra.directory.impl
{
	using CATConnection = com.quavanex.catjsystem.catjsypersistency.CATConnection;
	using CategorizationInfo = com.quavanex.catjwsinfra.directory.CategorizationInfo;
	using InterfaceInfo = com.quavanex.catjwsinfra.directory.InterfaceInfo;
	using ServiceInfo = com.quavanex.catjwsinfra.directory.ServiceInfo;

	/// <summary>
	/// The database half of the directory: a service is one SERVICES row (SERVICE, INTERFACE,
	/// DESCRIPTION, ACCESSPOINT) and one CATEGORY row (SERVICE, NAME, VALUE) per categorization.
	/// </summary>
	public partial class ServiceDirectory
	{
		/// <summary> Registers the services, replacing any earlier registration of the same ids. </summary>
		public virtual void addServices(ServiceInfo[] services)
		{
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("addServices " + dump(services));
			// check runs over the whole array before any connection is opened. A description of
			// 256 characters in the third service therefore throws, and none of the services is
			// written.
			check(services);
			if (services == null || services.Length == 0)
				return;
			CATConnection connection = getConnection();
			for (int i = 0; i < services.Length; i++)
			{
				System.String[] fieldNames = new System.String[]{SERVICE};
				System.String[] fieldValues = new System.String[]{services[i].getServiceId()};
				// Deleting by SERVICE in both tables first means categorizations left out of the
				// new list do not remain from an earlier registration.
				connection.delete(_categoryTable, fieldNames, fieldValues);
				connection.delete(_serviceTable, fieldNames, fieldValues);
				// The values follow the SERVICES column order from the constructor: SERVICE,
				// INTERFACE, DESCRIPTION, ACCESSPOINT.
				connection.insert(_serviceTable, new object[]{services[i].getServiceId(), services[i].getInterface().getInterfaceId(), services[i].getDescription(), services[i].getAccessPoint()});
				CategorizationInfo[] categories = services[i].getCategorization();
				// A null categorization array inserts no CATEGORY rows, and the service row alone
				// is stored.
				for (int j = 0; categories != null && j < categories.Length; j++)
					connection.insert(_categoryTable, new object[]{services[i].getServiceId(), categories[j].getName(), categories[j].getValue()});
			}
			releaseConnection(connection);
		}

		/// <summary>
		/// The services that have every given categorization (name and value) and whose access point
		/// answers the ping.
		/// </summary>
		public virtual ServiceInfo[] queryServices(CategorizationInfo[] categorizations)
		{
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("queryServices " + dump(categorizations));
			CATConnection connection = getConnection();
			java.util.Vector rows = connection.select(_serviceTable, null, null);
			java.util.Vector result = new java.util.Vector();
			for (int i = 0; i < rows.size(); i++)
			{
				// Each selected row is one candidate service, and its first column holds the
				// service id.
				System.String serviceId = (System.String)((object[])rows.elementAt(i))[0];
				bool matches = true;
				// With a null or empty list, matches stays true and every service is a candidate.
				// Otherwise the loop stops at the first categorization with no CATEGORY row for
				// this id, name and value. For example, asking for (a,1) and (b,2) when the
				// service has only (a,1) fails on (b,2).
				for (int j = 0; matches && categorizations != null && j < categorizations.Length; j++)
					matches = connection.select(_categoryTable, new System.String[]{SERVICE, NAME, VALUE}, new object[]{serviceId, categorizations[j].getName(), categorizations[j].getValue()}).size() > 0;
				if (!matches)
					continue;
				// The service is read again by id, so the result carries all of its
				// categorizations, not only the ones asked for.
				ServiceInfo service = getServiceInfo(new System.String[]{SERVICE}, new System.String[]{serviceId});
				// Each matching service costs one HTTP ping. A service whose ping fails is left
				// out without any error.
				if (service != null && pingService(service.getAccessPoint()))
					result.addElement(service);
			}
			releaseConnection(connection);
			// No match gives a zero-length array, not null.
			ServiceInfo[] services = new ServiceInfo[result.size()];
			result.copyInto(services);
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("queryServices return " + dump(services));
			return services;
		}

		/// <summary> The first service whose columns hold the given values, with its categorizations; null when none. </summary>
		private ServiceInfo getServiceInfo(System.String[] fieldNames, System.String[] fieldValues)
		{
			CATConnection connection = getConnection();
			java.util.Vector rows = connection.select(_serviceTable, fieldNames, fieldValues);
			ServiceInfo service = null;
			// Only the first matching row is used. When there is none, service stays null and null
			// is returned.
			if (rows.size() > 0)
			{
				object[] row = (object[])rows.elementAt(0);
				service = new ServiceInfo();
				service.setServiceId((System.String)row[0]);
				InterfaceInfo itf = new InterfaceInfo();
				itf.setInterfaceId((System.String)row[1]);
				service.setInterface(itf);
				service.setDescription((System.String)row[2]);
				service.setAccessPoint((System.String)row[3]);
				// CATEGORY columns are SERVICE, NAME, VALUE, so c[1] is the name and c[2] is the
				// value.
				java.util.Vector categoryRows = connection.select(_categoryTable, new System.String[]{SERVICE}, new object[]{row[0]});
				CategorizationInfo[] categories = new CategorizationInfo[categoryRows.size()];
				for (int i = 0; i < categories.Length; i++)
				{
					object[] c = (object[])categoryRows.elementAt(i);
					categories[i] = new CategorizationInfo();
					categories[i].setName((System.String)c[1]);
					categories[i].setValue((System.String)c[2]);
				}
				service.setCategorization(categories);
			}
			releaseConnection(connection);
			return service;
		}
	}
}
