using System;
using System.Runtime.CompilerServices;
using java.util;

namespace com.quavanex.catjsystem.catjsymonitor
{
	// the member of CATMonitorManager that executeCommand and sendMonitorInfos use
	public partial class CATMonitorManager
	{
		// "SET " + groups of "name trace level counting debugging", the layout sendMonitorInfos writes
		[MethodImpl(MethodImplOptions.Synchronized)]
		private void modifyMonitors(String cmd, CATIMonitorListener listener)
		{
			StringTokenizer st = new StringTokenizer(cmd, " ");
			while (st.countTokens() >= 5)
			{
				CATMonitor m = (CATMonitor)getMonitor(st.nextToken());
				m.bTrace = System.Boolean.Parse(st.nextToken());
				m.traceLevel = java.lang.Integer.parseInt(st.nextToken());
				m.bCounting = System.Boolean.Parse(st.nextToken());
				m.bDebugging = System.Boolean.Parse(st.nextToken());
			}
		}
	}
}
