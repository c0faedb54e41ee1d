/*
 * Measures web-service calls with a single stopwatch. beginMeasurement and endMeasurement bracket
 * a call, and the result goes into the call count, the failure count, the total time and a
 * sequence of method-and-duration lines. IPD timings are summed separately per category.
 * resetMeasurements restarts the life-time clock and clears the totals.
 */
using System;
namespace com.quavanex.selveto.pprwebbrowser.util
{
	
	public class WebServicePerformance
	{
		private long _starttime;
		private long _begintime;
		private long _lastcalltime;
		private long _completetime;
		private long _wsCalls;
		private long _wsCallsFailed;
		private java.util.Vector _wsCallSequence;
		private bool _running;
		private java.util.Hashtable _ipdCalls;
		public WebServicePerformance()
		{
			this._wsCallSequence = new java.util.Vector();
			this._running = false;
			// The start time stays 0 until resetMeasurements runs, so before that getLifeTime
			// returns the whole current millisecond clock value.
			this._starttime = 0;
			this._ipdCalls = new java.util.Hashtable();
		}
		public virtual void  resetMeasurements()
		{
			this._starttime = java.lang.System.currentTimeMillis();
			this._lastcalltime = 0;
			this._completetime = 0;
			this._wsCalls = 0;
			this._wsCallsFailed = 0;
			// The sequence vector is emptied in place, so a reference taken from getCallSequence
			// sees it empty. The IPD table is replaced instead, so an old reference keeps its
			// values.
			this._wsCallSequence.removeAllElements();
			this._ipdCalls = new java.util.Hashtable();
			this._running = false;
		}
		
		public virtual long getLifeTime()
		{
			return java.lang.System.currentTimeMillis() - this._starttime;
		}
		public virtual long getCompleteTime()
		{
			return this._completetime;
		}
		public virtual long getLastCallTime()
		{
			return this._lastcalltime;
		}
		public virtual long getNbCalls()
		{
			return this._wsCalls;
		}
		public virtual long getNbCallsFailed()
		{
			return this._wsCallsFailed;
		}
		public virtual java.util.Vector getCallSequence()
		{
			return this._wsCallSequence;
		}
		public virtual void  beginMeasurement()
		{
			// A second begin only warns on standard error and then restarts the stopwatch, so the
			// earlier start time is lost.
			if (this._running)
				System.Console.Error.WriteLine("Tried to start performance measurement while stopwatch was running.");
			this._running = true;
			this._begintime = java.lang.System.currentTimeMillis();
			System.Console.Out.WriteLine(new System.Text.StringBuilder().Append("enter at:").Append(this._begintime).ToString());
		}
		public virtual void  endMeasurement(System.String iMethodname, bool iSucceeded)
		{
			this._running = false;
			long time = java.lang.System.currentTimeMillis();
			System.Console.Out.WriteLine(new System.Text.StringBuilder("leave at:").Append(time).ToString());
			long diffTime = time - this._begintime;
			this._lastcalltime = diffTime;
			this.addMeasurement(diffTime, iMethodname, iSucceeded);
		}
		public virtual void  addMeasurement(long duration, System.String iMethodname, bool iSucceeded)
		{
			this._wsCalls++;
			if (!iSucceeded)
				this._wsCallsFailed++;
			this._completetime += duration;
			// Each entry is the method name, a comma, a tab and the duration, for example
			// "login,\t120".
			this._wsCallSequence.addElement(new System.Text.StringBuilder().Append(iMethodname).Append(",\t").Append(duration).ToString());
		}
		public virtual void  addIPDMeasurement(System.String iCategory, long iMilliseconds)
		{           
			// Each category maps to a two-element array of total milliseconds and call count,
			// updated in place; calls of 30 and 50 ms give {80, 2}.
			long[] values = (long[]) this._ipdCalls.get(iCategory);
			if (values == null)
				values = new long[2];
			values[0] += iMilliseconds;
			values[1]++;
			this._ipdCalls.put(iCategory, values);
		}
		public virtual long[] getIPDMeasurement(System.String iCategory)
		{
			return (long[]) this._ipdCalls.get(iCategory);
		}
		public virtual java.util.Hashtable getIPDMeasurements()
		{
			return this._ipdCalls;
		}
	} //end of class
} //end of namespace
