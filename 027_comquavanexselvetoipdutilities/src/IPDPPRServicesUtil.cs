// The session utility of the IPD web service, over the session table of IPDNETUtils. Used by 044
// (IPDGenericServices, IPDPPRServicesImpl) and 027 (IPDTypeCache, IPDPPRServicesReplica, IPDObjectMetaData).
namespace com.quavanex.selveto.ipdutilities
{
	using com.quavanex.catjsystem;
	using com.quavanex.catjwsinfra;
	using com.quavanex.selveto.ipdif;
	using com.quavanex.selveto.pprwebbrowser.exception;
	using com.quavanex.selveto.pprwebbrowser.util;

	/// <summary>
	/// Keeps, in the session table of the current CATSession, one IPDSessionData (connector and type cache)
	/// per session token (the IPD client id), and writes the call data to the traces.
	/// </summary>
	public class IPDPPRServicesUtil
	{
		private static CATTrace _trace = IPDUtilities.getTrace(typeof(IPDPPRServicesUtil));
		private static IPDConfigurationManager _configManager = new IPDConfigurationManager();

		public static IPDConfigurationManager getConfigManager()
		{
			return _configManager;
		}

		public static void setIPDConnector(SessionToken iSessionId, IPDConnector iConnector)
		{
			java.util.Hashtable table = IPDNETUtils.getSessionTable();
			if (table == null)
				table = IPDNETUtils.getNewSessionTable();
			table.put(iSessionId.getSessionId(), new IPDSessionData(iConnector, new IPDTypeCache(iConnector)));
		}

		/// <summary>Ends the IPD session of the token (logout) and forgets it.</summary>
		public static void removeIPDConnector(SessionToken iSessionId)
		{
			java.util.Hashtable table = IPDNETUtils.getSessionTable();
			IPDSessionData data = table == null ? null : (IPDSessionData)table.remove(iSessionId.getSessionId());
			if (data == null)
				throw new PPRSessionException(PPRSessionException.MSG_EXPIRED);
			data.getIPDConnector().destroy();
		}

		private static IPDSessionData getSessionData(SessionToken iSessionId)
		{
			java.util.Hashtable table = IPDNETUtils.getSessionTable();
			IPDSessionData data = table == null || iSessionId == null ? null : (IPDSessionData)table.get(iSessionId.getSessionId());
			if (data == null)
				throw new PPRSessionException(PPRSessionException.MSG_EXPIRED).toCSE();
			return data;
		}

		/// <summary>The connector of the token; CATServiceException when the session is unknown.</summary>
		public static IPDConnector getIPDConnectorCatEx(SessionToken iSessionId)
		{
			return getSessionData(iSessionId).getIPDConnector();
		}

		public static IPDTypeCache getIPDTypeCacheCatEx(SessionToken iSessionId)
		{
			return getSessionData(iSessionId).getTypeCache();
		}

		public static void logAttribute(CATTrace iTrace, string iName, string iValue)
		{
			if (iTrace.isActivated())
				iTrace.println("  " + iName + " = <" + iValue + ">");
		}

		public static void logClassIdentifier(CATTrace iTrace, com.quavanex.pprgenericws.ClassIdentifier iClassId)
		{
			if (iClassId == null)
				logAttribute(iTrace, "classIdentifier", null);
			else
				logAttribute(iTrace, "classIdentifier", iClassId.getName() + " / " + com.ms.vjsharp.lang.StringImpl.createString(iClassId.getID()));
		}

		public static void logModeClause(CATTrace iTrace, com.quavanex.pprgenericws.ModeClause iModeClause)
		{
			logAttribute(iTrace, "modeClause", iModeClause == null ? null : iModeClause.getClause());
		}

		public static void logPackageIdentifiers(CATTrace iTrace, com.quavanex.pprgenericws.PackageIdentifier[] iPackages)
		{
			if (iPackages == null)
				return;
			for (int i = 0; i < iPackages.Length; i++)
				logAttribute(iTrace, "package[" + i + "]", iPackages[i].getName() + " / " + com.ms.vjsharp.lang.StringImpl.createString(iPackages[i].getID()));
		}

		public static void logException(java.lang.Exception iException)
		{
			_trace.println("Exception: " + iException.getMessage());
			if (_trace.isActivated())
				_trace.printStackTrace(iException);
		}

		/// <summary>Writes the call figures of the connector's session to the trace.</summary>
		public static void printPerfData(IPDConnector iConnector)
		{
			WebServicePerformance perf = iConnector.getPerfo();
			if (perf == null || !_trace.isActivated())
				return;
			_trace.println("Session <" + iConnector.getClientId() + ">: life time " + perf.getLifeTime() + " ms, calls " + perf.getNbCalls()
				+ " (failed " + perf.getNbCallsFailed() + "), time in calls " + perf.getCompleteTime() + " ms");
			java.util.Enumeration categories = perf.getIPDMeasurements().keys();
			while (categories.hasMoreElements())
			{
				string category = (string)categories.nextElement();
				long[] m = perf.getIPDMeasurement(category);
				_trace.println("  " + category + ": " + string.Join(" ", System.Array.ConvertAll(m, x => x.ToString())));
			}
		}
	}
}
