// Part of the maker's framework (com.quavanex.catjsystem.catjsymonitor), used by 016.
// The monitors themselves are part 010 (CATJSyMonitor): these are the short entry points other parts call.
namespace com.quavanex.catjsystem.catjsymonitor
{
	/// <summary>Short name for CATMonitorManager.get.</summary>
	public class CATMonitorMgr
	{
		public static CATIMonitor Get(string name)
		{
			return CATMonitorManager.get(name);
		}
	}

	/// <summary>The monitor of a class, named after its full name.</summary>
	public class CATMonitorInitializer
	{
		public static CATIMonitor getMonitor(System.Type type)
		{
			return CATMonitorManager.get(type.FullName);
		}
	}

	/// <summary>The monitor of a class within a group of traces, named "group.class".</summary>
	public class MonitorFactory
	{
		public static CATIMonitor getMonitor(string group, string className)
		{
			return CATMonitorManager.get(group + "." + className);
		}
	}
}
