// Part of the maker's framework (com.quavanex.catjsystem), used by 016/021/024.
namespace com.quavanex.catjsystem
{
	/// <summary>
	/// One-shot alarms: <see cref="create"/> calls the listener's alarm() once, on a pool thread,
	/// after the delay. A listener that wants a periodic call re-arms itself from alarm().
	/// </summary>
	public class CATAlarmManager
	{
		private static readonly CATAlarmManager _instance = new CATAlarmManager();
		private readonly System.Collections.Generic.HashSet<System.Threading.Timer> _timers = new System.Collections.Generic.HashSet<System.Threading.Timer>();

		public static CATAlarmManager getInstance() => _instance;

		public virtual void create(long delayMillis, CATIAlarmListener listener)
		{
			System.Threading.Timer timer = null;
			timer = new System.Threading.Timer(_ =>
			{
				lock (_timers) _timers.Remove(timer);
				timer.Dispose();
				listener.alarm();
			});
			// Kept referenced until it fires, so the collector does not drop a pending alarm.
			lock (_timers) _timers.Add(timer);
			timer.Change(System.Math.Max(0, delayMillis), System.Threading.Timeout.Infinite);
		}
	}
}
