// Part of the maker's framework (com.quavanex.catjsystem.catjsymonitor), used by 016.
namespace com.quavanex.catjsystem.catjsymonitor
{
	/// <summary>Trace levels passed to CATIMonitor.isTracing.</summary>
	public static class CATIMonitor_Fields
	{
		// the level CATMonitorManager.activateTrace(name, flag) switches on
		public const int M_kGeneralTrace = 1;
	}
}
