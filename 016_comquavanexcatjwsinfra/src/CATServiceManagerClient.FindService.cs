using System;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;

namespace com.quavanex.catjwsinfra
{
	public partial class CATServiceManagerClient
	{
		/// <summary>
		/// Returns the remote proxy of the service, built once and cached; the service directory
		/// named by CATJWSServiceDirectory in the session environment tells where it runs.
		/// </summary>
		public override Object findService(String targetService)
		{
			if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
				mon.traceText("CATServiceManagerClient.findService(" + targetService + ")");
			Object proxy = _serviceIdToProxy.get(targetService);
			if (proxy == null)
			{
				CATSession session = CATSession.getCurrentSession();
				if (session != null && session.getEnv() != null)
					_currentServiceDirectoryUri = session.getEnv().getValue("CATJWSServiceDirectory", null);
				Object[] ret = queryService(targetService);
				if (ret != null)
				{
					proxy = ret[0];
					_serviceIdToProxy.put(targetService, proxy);
					_serviceIdToItfDescriptor.put(getServiceId(targetService), ret[1]);
				}
			}
			return proxy;
		}
	}
}
