/*
 * Persistent service directory that stores ServiceInfo records in two tables, SERVICES and
 * CATEGORY, reached through the persistency connection named "JSystem". queryService builds a
 * one-column filter on SERVICE and hands it to getServiceInfo, while removeServices deletes the
 * matching rows from both tables for each id. The check helpers hold every stored string to the
 * 255-character column width before anything is written, and the dump helpers render arrays as
 * text for tracing. pingService probes a service's access point over HTTP, and its nested
 * serializer and deserializer report the result through the instance's alive field.
 */
namespace com.quavanex.catjwsinfra.directory.impl
{
	using System;
	
	using CATIMonitor = com.quavanex.catjsystem.catjsymonitor.CATIMonitor;
	using HttpConnection = com.quavanex.catjsystem.catjsyhttp.HttpConnection;
	using IDeserializable = com.quavanex.catjsystem.catjsyhttp.IDeserializable;
	using ISerializable = com.quavanex.catjsystem.catjsyhttp.ISerializable;
	using TransportException = com.quavanex.catjsystem.catjsyhttp.TransportException;
	using CATColumn = com.quavanex.catjsystem.catjsypersistency.CATColumn;
	using CATColumnString = com.quavanex.catjsystem.catjsypersistency.CATColumnString;
	using CATConnection = com.quavanex.catjsystem.catjsypersistency.CATConnection;
	using CATPersistencyManager = com.quavanex.catjsystem.catjsypersistency.CATPersistencyManager;
	using CATTable = com.quavanex.catjsystem.catjsypersistency.CATTable;
	using CategorizationInfo = com.quavanex.catjwsinfra.directory.CategorizationInfo;
	using IServiceDirectory = com.quavanex.catjwsinfra.directory.IServiceDirectory;
	using ServiceInfo = com.quavanex.catjwsinfra.directory.ServiceInfo;
	
	/// <summary>
	/// Class used to build a common service directory, the kind used in a
	/// client-server environment.
	/// Common service directories are persistent and centralized.
	/// The directory can be queried by its unique serviceId or through
	/// a list of CategorizationInfo.
	/// </summary>
	public partial class ServiceDirectory : IServiceDirectory
	{
		/// <summary>
		/// Every use of this monitor in the class is guarded by isTracing, so dump strings are only
		/// built when general tracing is on.
		/// </summary>
		private static readonly CATIMonitor mon = global::com.quavanex.catjsystem.catjsymonitor.CATMonitorMgr.Get("ServiceDirectory.WS");
		
		// arbitrary limit
		private const int MAXCHARLENGTH = 255;
		
		/// <summary>
		/// The CATEGORY table holds one row per (service, name, value) triple and the SERVICES
		/// table one row per service, both keyed by the SERVICE column, so one filter on that
		/// column reaches both.
		/// </summary>
		private CATTable _categoryTable;
		private CATTable _serviceTable;
		/// <summary>
		/// pingService resets this to false on each call, and PingAnswerDeserializer or the 401/407
		/// branch may set it to true before pingService returns it.
		/// </summary>
		private bool alive;
		
		public const System.String CATENVIRONMENT_SD_URI = "CATJWSServiceDirectory";
		public const System.String CATSETTING_SD_REPOSITORY = "ServiceDirectoryRemoteSettings";
		public const System.String CATSETTING_SD_REMOTE_USR = "ServiceDirectoryRemoteUsr";
		public const System.String CATSETTING_SD_REMOTE_PWD = "ServiceDirectoryRemotePwd";
		public const System.String CATSETTING_SD_SSL_TRUSTSTORE_PWD = "ServiceDirectorySSLTrustStorePwd";
		public const System.String CATSETTING_SD_SSL_KEYSTORE_PWD = "ServiceDirectorySSLKeyStorePwd";
		public const System.String CATSETTING_PROXY_REPOSITORY = "ServiceDirectoryProxySettings";
		public const System.String CATSETTING_PROXY_USR = "ServiceDirectoryProxyUsr";
		public const System.String CATSETTING_PROXY_PWD = "ServiceDirectoryProxyPwd";
		
		/// <summary>
		/// These are column names, and SERVICE is the key column shared by both tables.
		/// </summary>
		private const System.String SERVICE = "SERVICE";
		private const System.String NAME = "NAME";
		private const System.String VALUE = "VALUE";
		private const System.String INTERFACE = "INTERFACE";
		private const System.String DESCRIPTION = "DESCRIPTION";
		private const System.String ACCESSPOINT = "ACCESSPOINT";
		
		/// <summary>
		/// Queries the directory for a specific ServiceInfo identified by its Id.
		/// If no ServiceInfo matches the Id, null is returned.
		/// </summary>
		/// <param name="serviceName">The service id to query on</param>
		/// <returns>The associated ServiceInfo</returns>
		/// <throws>  com.quavanex.catjwsinfra.CATServiceException </throws>
		public virtual ServiceInfo queryService(System.String serviceName)
		{
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("queryService " + serviceName);
			// fieldNames and fieldValues are parallel arrays, so name i is matched against value
			// i; here there is a single SERVICE = serviceName condition.
			System.String[] fieldNames = new System.String[]{SERVICE};
			System.String[] fieldValues = new System.String[]{serviceName};
			ServiceInfo service = getServiceInfo(fieldNames, fieldValues);
			// When no service matches, the dump of the one-element array reads "ServiceInfo[1]"
			// followed by "services[0]=null".
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("queryService return " + dump(new ServiceInfo[]{service}));
			return service;
		}
		
		/// <summary>
		/// Removes a list of services from the directory.
		/// </summary>
		/// <param name="serviceIds">An array of service ids to remove</param>
		/// <throws>  com.quavanex.catjwsinfra.CATServiceException </throws>
		public virtual void  removeServices(System.String[] serviceIds)
		{
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("removeServices " + dump(serviceIds));
			// A null or empty array returns before a connection is requested, so no database work
			// happens.
			if (serviceIds == null || serviceIds.Length == 0)
				return ;
			// One connection serves all the deletes in the loop.
			CATConnection connection = getConnection();
			for (int i = 0; i < serviceIds.Length; i++)
			{
				System.String[] fieldNames = new System.String[]{SERVICE};
				System.String[] fieldValues = new System.String[]{serviceIds[i]};
				// For each id the category rows are deleted first and then the service row, both
				// with the same SERVICE filter.
				connection.delete(_categoryTable, fieldNames, fieldValues);
				connection.delete(_serviceTable, fieldNames, fieldValues);
			}
			releaseConnection(connection);
		}
		
		/// <summary>For debug purposes. </summary>
		public static System.String dump(ServiceInfo[] services)
		{
			// For example, an array holding one null entry renders as "ServiceInfo[1]", a newline,
			// then "services[0]=null".
			java.lang.StringBuffer result = new java.lang.StringBuffer();
			if (services == null)
			{
				result.append("null");
			}
			else
			{
				result.append("ServiceInfo[").append(services.Length).append(']');
				for (int i = 0; i < services.Length; i++)
				{
					result.append('\n').append("services[").append(i).append("]=");
					if (services[i] == null)
					{
						result.append("null");
					}
					else
					{
						result.append(services[i].getDescription()).append(' ');
						result.append(services[i].getServiceId()).append(' ');
						result.append(services[i].getAccessPoint()).append(" Interface ");
						// Each non-null service must have a non-null interface, or this call
						// throws.
						result.append(services[i].getInterface().getInterfaceId()).append(' ');
						result.append(dump(services[i].getCategorization()));
					}
				}
			}
			return result.ToString();
		}
		
		/// <summary>For debug purposes. </summary>
		private static System.String dump(CategorizationInfo[] infos)
		{
			java.lang.StringBuffer result = new java.lang.StringBuffer();
			// For example, a single categorization ("ds-domain", "x") renders as
			// "CategoryInfos((ds-domain, x))", and a null array as "CategoryInfos(null)".
			result.append("CategoryInfos(");
			if (infos == null)
				result.append("null");
			else
			{
				for (int i = 0; i < infos.Length; i++)
				{
					if (i > 0)
						result.append(", ");
					result.append('(').append(infos[i].getName()).append(", ").append(infos[i].getValue()).append(')');
				}
			}
			result.append(')');
			return result.ToString();
		}
		
		/// <summary>
		/// This throws CATServiceException on the first field that is null or longer than
		/// MAXCHARLENGTH, which matches the column width. For example, a 255-character description
		/// passes and a 256-character one fails. Entries and their interfaces must be non-null, and
		/// a null array passes without error.
		/// </summary>
		private static void  check(ServiceInfo[] services)
		{
			if (services != null)
			{
				for (int i = 0; i < services.Length; i++)
				{
					if (services[i].getDescription() == null || services[i].getDescription().Length > MAXCHARLENGTH)
						throw new com.quavanex.catjwsinfra.CATServiceException(new java.lang.IllegalArgumentException("Error in ServiceInfo description"));
					if (services[i].getServiceId() == null || services[i].getServiceId().Length > MAXCHARLENGTH)
						throw new com.quavanex.catjwsinfra.CATServiceException(new java.lang.IllegalArgumentException("Error in ServiceInfo serviceId"));
					if (services[i].getAccessPoint() == null || services[i].getAccessPoint().Length > MAXCHARLENGTH)
						throw new com.quavanex.catjwsinfra.CATServiceException(new java.lang.IllegalArgumentException("Error in ServiceInfo accessPoint"));
					if (services[i].getInterface().getInterfaceId() == null || services[i].getInterface().getInterfaceId().Length > MAXCHARLENGTH)
						throw new com.quavanex.catjwsinfra.CATServiceException(new java.lang.IllegalArgumentException("Error in ServiceInfo Interface interfaceId"));
					// Categorizations are validated by the same rules, and a null categorization
					// array is accepted.
					check(services[i].getCategorization());
				}
			}
		}
		
		/// <summary>For debug purposes. </summary>
		private static System.String dump(System.String[] ids)
		{
			java.lang.StringBuffer result = new java.lang.StringBuffer();
			result.append("(");
			// For example, {"a", "b"} renders as "(a, b)" and an empty array as "()".
			if (ids == null)
				result.append("null");
			else
			{
				for (int i = 0; i < ids.Length; i++)
				{
					if (i > 0)
						result.append(", ");
					result.append(ids[i]);
				}
			}
			result.append(')');
			return result.ToString();
		}
		
		private static void  check(CategorizationInfo[] infos)
		{
			if (infos != null)
			{
				for (int i = 0; i < infos.Length; i++)
				{
					if (infos[i].getName() == null || infos[i].getName().Length > MAXCHARLENGTH)
						throw new com.quavanex.catjwsinfra.CATServiceException(new java.lang.IllegalArgumentException("Error in CategorizationInfo name"));
					if (infos[i].getValue() == null || infos[i].getValue().Length > MAXCHARLENGTH)
						throw new com.quavanex.catjwsinfra.CATServiceException(new java.lang.IllegalArgumentException("Error in CategorizationInfo value"));
				}
			}
		}
		
		/// <summary>
		/// This returns true when the HTTP exchange yields the body "alive", or when the transport
		/// fails with status 401 or 407. Any other failure returns false.
		/// </summary>
		private bool pingService(System.String iAccesspoint)
		{
			HttpConnection aHttpConnection = new HttpConnection();
			
			// The reset ensures that a failure which neither the deserializer nor the status check
			// marks as alive returns false.
			this.alive = false;
			
			try
			{
				java.util.Hashtable httpHeaders = new java.util.Hashtable();
				httpHeaders.put("Content-Type", "text/plain");
				// The literal "&ping=true" is appended to the access point as given, and the
				// request body is empty because PingRequestSerializer writes nothing.
				aHttpConnection.transport(new java.lang.StringBuffer().append(iAccesspoint).append("&ping=true").ToString(), httpHeaders, new PingRequestSerializer(this), new PingAnswerDeserializer(this));
			}
			catch (TransportException e)
			{
				// HTTP 401 (unauthorized) and 407 (proxy authentication required) show that the
				// host answered and only refused credentials, so the service counts as reachable.
				int status = aHttpConnection.getResponseStatus();
				if (status == 401 || status == 407)
				{
					this.alive = true;
				}
			}
			catch (System.Exception t)
			{
				// Other exceptions are wrapped into a Throwable for the monitor's traceException,
				// and alive keeps whatever value it already had.
				java.lang.Throwable e = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(t);
				if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
					mon.traceException("Error caught while pinging service", e);
			}
			return this.alive;
		}
		
		private class PingRequestSerializer : ISerializable
		{
			/// <summary>
			/// Nothing is written, so only reachability of the host and port is tested.
			/// </summary>
			public virtual void  serialize(java.io.OutputStream stream)
			{
				// do nothing here, do not call the serviceDirecory this time, all we
				// want is to know that we can reach the physical host at some port
			}

			/// <summary>
			/// The enclosing directory is kept so the deserializer side can write its alive field.
			/// </summary>
			private ServiceDirectory _enclosingInstance;

			public ServiceDirectory Enclosing_Instance
			{
				get
				{
					return _enclosingInstance;
				}

			}
			
			public PingRequestSerializer(ServiceDirectory enclosingInstance)
			{
				this._enclosingInstance = enclosingInstance;
			}
		}
		
		private class PingAnswerDeserializer : IDeserializable
		{
			private ServiceDirectory _enclosingInstance;

			public ServiceDirectory Enclosing_Instance
			{
				get
				{
					return _enclosingInstance;
				}

			}
			
			public PingAnswerDeserializer(ServiceDirectory enclosingInstance)
			{
				this._enclosingInstance = enclosingInstance;
			}
			/// <summary>
			/// This reads the whole response one byte at a time and sets alive only when the text
			/// equals "alive" exactly. For example, "alive\n" or "Alive" gives false.
			/// </summary>
			public virtual void  deserialize(java.io.InputStream stream)
			{
				
				java.io.StringWriter writer = new java.io.StringWriter();
				try
				{
					int c;
					while ((c = stream.read()) != - 1)
					{
						writer.write(c);
					}
					
					Enclosing_Instance.alive = "alive".Equals(writer.ToString());
				}
				catch (java.io.IOException e)
				{
					if (ServiceDirectory.mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
						ServiceDirectory.mon.traceException("Error caught while pinging service", e);
				}
			}
		}
		
		/// <throws>  com.quavanex.catjwsinfra.CATServiceException </throws>
		private static CATConnection getConnection()
		{
			// A null connection becomes a CATServiceException, and a non-null one is passed to
			// check() before it is returned.
			CATConnection connection = CATPersistencyManager.getConnection("JSystem");
			if (connection != null)
			{
				connection.check();
			}
			else
			{
				throw new com.quavanex.catjwsinfra.CATServiceException(new java.lang.RuntimeException("Error in getConnection"));
			}
			return connection;
		}
		
		/// <summary>
		/// This method has no body, so the connection obtained by removeServices is not closed
		/// here.
		/// </summary>
		private static void  releaseConnection(CATConnection iConnection)
		{
		}
		
		/// <summary>
		/// The constructor only describes the tables. Every column is a string of MAXCHARLENGTH,
		/// which is why check rejects longer values.
		/// </summary>
		public ServiceDirectory()
		{
			this._categoryTable = new CATTable("CATEGORY", new CATColumn[]{new CATColumnString(SERVICE, MAXCHARLENGTH), new CATColumnString(NAME, MAXCHARLENGTH), new CATColumnString(VALUE, MAXCHARLENGTH)});
			this._serviceTable = new CATTable("SERVICES", new CATColumn[]{new CATColumnString(SERVICE, MAXCHARLENGTH), new CATColumnString(INTERFACE, MAXCHARLENGTH), new CATColumnString(DESCRIPTION, MAXCHARLENGTH), new CATColumnString(ACCESSPOINT, MAXCHARLENGTH)});
		}
	}
}
