/*
 * Counts calls, failed calls and the highest number of calls open at once, and sums the wall-clock
 * time during which at least one call was open. Overlapping time counts once: calls from 0 to 10
 * ms and from 5 to 20 ms start the clock at 0 and stop it at 20, adding 20 ms rather than 25.
 */
namespace com.quavanex.selveto.pprwebbrowser.util
{
	public class ProfilerMeasurement
	{
		private long _begintime;
		private long _completetime;
		private long _runningCalls;
		private long _calls;
		private long _callsFailed;
		private long _maxParallel;
		/// <summary>
		/// While calls are still open, the time since the clock started is added to the stored
		/// total.
		/// </summary>
		public virtual long getTime()
		{
			long time = this._completetime;
			if (this._runningCalls > 0)
				time += java.lang.System.currentTimeMillis() - this._begintime;
			return time;
		}
		public virtual long getCalls()
		{
			return this._calls;
		}
		public virtual long getCallsFailed()
		{
			return this._callsFailed;
		}
		public virtual long getMaxParallel()
		{
			return this._maxParallel;
		}
		public virtual void  startCall()
		{
			if (this._runningCalls == 0)
				this._begintime = java.lang.System.currentTimeMillis();
			this._runningCalls++;
			if (this._maxParallel < this._runningCalls)
				this._maxParallel = this._runningCalls;
		}
		public virtual void  endCall(bool iSucceeded)
		{
			this._runningCalls--;
			this._calls++;
			if (!iSucceeded)
				this._callsFailed++;
			if (this._runningCalls == 0)
				this._completetime += java.lang.System.currentTimeMillis() - this._begintime;
		}
	} //end of class
} //end of namespace
