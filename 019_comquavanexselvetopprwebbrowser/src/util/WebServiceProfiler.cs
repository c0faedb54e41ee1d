/*
 * Single shared profiler that, once the profiler.switch system property is set, times web-service
 * and IPD calls per client. It can also keep per-method totals and log start and end lines to a
 * file. Each begin hands out an id from one counter, and the matching end needs that id and client
 * to find the same measurement. Calls begun without a client are held by id until their end call
 * files them under the client given then. With profiling off, web-service calls still write trace
 * lines while the trace is active, and IPD calls do nothing.
 */
using System;
namespace com.quavanex.selveto.pprwebbrowser.util
{
	
	public class WebServiceProfiler
	{
		private static com.quavanex.catjsystem.CATTrace _trace = com.quavanex.catjsystem.CATTrace.getTrace(typeof(WebServiceProfiler));
		
		[com.ms.vjsharp.cor.JavaFlags(0)]
		public bool _profiling;
		private static WebServiceProfiler _instance = new WebServiceProfiler();
		/// <summary>
		/// Web-service measurements keyed by client ID. All calls of one client share one
		/// measurement, so overlapping calls raise its parallel count.
		/// </summary>
		private System.Collections.Hashtable _wsMeasm;
		private System.Collections.Hashtable _ipdMeasm;
		/// <summary>
		/// Stays null unless profiler.method.summary is "true"; being non-null is what switches on
		/// the per-method totals in begin and end.
		/// </summary>
		private java.util.Hashtable _methodsummary;
		private System.Collections.Hashtable _id2method;
		/// <summary>
		/// Measurements of calls begun with a negative client ID, keyed by call id until the call
		/// ends.
		/// </summary>
		private System.Collections.Hashtable _tempMeasm;
		/// <summary>
		/// One counter shared by web-service and IPD calls, also used as the suffix of a rolled log
		/// file.
		/// </summary>
		private long _nextId;
		/// <summary>
		/// Maps a call id to its method name between begin and end, so the trace and log end lines
		/// can name the method.
		/// </summary>
		private System.Collections.Hashtable _activeMethods;
		private System.IO.FileStream _logMethodStream;
		private System.IO.FileInfo _logMethodFile;
		private static readonly System.String _newline = System.Environment.NewLine;
		/// <summary>
		/// Byte size above which the method log is closed and continued in a new file.
		/// </summary>
		private const long _maxsize = 1000000;
		public static WebServiceProfiler getInstance()
		{
			return _instance;
		}
		private WebServiceProfiler()
		{
			this._profiling = true;
			this._wsMeasm = new System.Collections.Hashtable();
			this._ipdMeasm = new System.Collections.Hashtable();
			this._methodsummary = null;
			this._id2method = null;
			this._tempMeasm = new System.Collections.Hashtable();
			this._nextId = 0;
			this._activeMethods = new System.Collections.Hashtable();
			// The "notdef" default marks the property as absent; any value that is set turns
			// profiling on.
			System.String key = java.lang.System.getProperty("profiler.switch", "notdef");
			if (key.Equals("notdef"))
			{
				this._profiling = false;
			}
			else
			{
				// Measurement tables and the summary switch are set up only on this path, so the
				// summary stays null while profiling is off.
				this.resetMeasurements();
				this._logMethodStream = null;
				System.String logmethod = java.lang.System.getProperty("profiler.method.logfile", "notdef");
				if (!String.Equals(logmethod, "notdef"))
				{
					// If the log file cannot be opened, a message goes to standard error and
					// profiling continues without the file log.
					try
					{
						this._logMethodStream = new System.IO.FileStream(logmethod, System.IO.FileMode.Append);
						this._logMethodFile = new System.IO.FileInfo(logmethod);
					}
					catch 
					{
						System.Console.Error.WriteLine(new System.Text.StringBuilder().Append("Cannot open file for logging method calls: ").Append(logmethod).ToString());
						this._logMethodStream = null;
					}
				}
			}
		}
		
		/// <summary>
		/// Replaces all measurement tables. The summary tables are created only when the summary
		/// property is "true" and are otherwise left as they were.
		/// </summary>
		private void  resetMeasurements()
		{
			this._wsMeasm = new System.Collections.Hashtable();
			this._ipdMeasm = new System.Collections.Hashtable();
			this._tempMeasm = new System.Collections.Hashtable();
			this._activeMethods = new System.Collections.Hashtable();
			System.String summarymethod = java.lang.System.getProperty("profiler.method.summary", "notdef");
			if (String.Equals(summarymethod, "true"))
			{
				this._methodsummary = new java.util.Hashtable();
				this._id2method = new System.Collections.Hashtable();
			}
		}
		/// <summary>
		/// Drops the client's web-service and IPD measurements and traces how many remain;
		/// measurements held by call id are not touched.
		/// </summary>
		public virtual void  removeMeasurements(int clientID)
		{
			this._wsMeasm.Remove(clientID);
			this._ipdMeasm.Remove(clientID);
			_trace.println(new System.Text.StringBuilder().Append("Remaining measurement objects: WS ").Append(this._wsMeasm.Count).Append("  IPD ").Append(this._ipdMeasm.Count).ToString());
		}
		public virtual ProfilerMeasurement getWSMeasurements(int clientID)
		{
			return (ProfilerMeasurement) this._wsMeasm[clientID];
		}
		public virtual ProfilerMeasurement getIPDMeasurements(int clientID)
		{
			return (ProfilerMeasurement) this._ipdMeasm[clientID];
		}
		public virtual java.util.Hashtable getMethodsummary()
		{
			return this._methodsummary;
		}
		public virtual long beginWSMeasurement(int clientID, System.String methodName)
		{
			
			long id;
			
			ProfilerMeasurement pm;
			if (!this._profiling)
			{
				// With profiling off, an id and method name are still recorded while the trace is
				// active, so the end call can print the name; otherwise -1 is returned.
				if (_trace.isActivated())
				{
					long idp = this._nextId++;
					this._activeMethods[idp] = methodName;
					_trace.println(new System.Text.StringBuilder().Append("id=").Append(idp).Append(" beginning of '").Append(methodName).Append("' at ").Append(this.getNow()).ToString());
					return idp;
				}
				return - 1;
			}
			id = this._nextId++;
			this._activeMethods[id] = methodName;
			if (this._methodsummary != null)
				this.startMethod(id, methodName);
			if (_trace.isActivated())
				_trace.println(new System.Text.StringBuilder().Append("id=").Append(id).Append(" beginning of '").Append(methodName).Append("' at ").Append(this.getNow()).ToString());
			if (this._logMethodStream != null)
				this.logMethodStream(new System.Text.StringBuilder().Append("WSP: S ").Append(id).Append(" F ").Append(methodName).Append(" T ").Append(this.getNow()).ToString());
			pm = null;
			// A non-negative client reuses or creates its stored measurement; otherwise a new
			// measurement is held under the call id.
			if (clientID >= 0)
			{
				pm = this.getWSMeasurements(clientID);
                
				if (pm == null)
				{
					pm = new ProfilerMeasurement();
					this._wsMeasm[clientID] = pm;
				}
			}
			else
			{
				pm = new ProfilerMeasurement();
				this._tempMeasm[id] = pm;
			}
			pm.startCall();
			return id;
		}
		public virtual void  endWSMeasurement(int clientID, long id, bool iSucceeded)
		{
			if (!this._profiling)
			{
				if (_trace.isActivated())
				{
					System.String methodName = ((System.String) this._activeMethods[id]);
					this._activeMethods.Remove(id);
					System.String successful = "successful";
					if (!iSucceeded)
						successful = "unsuccessful";
					_trace.println(new System.Text.StringBuilder().Append("id=").Append(id).Append(" ").Append(successful).Append(" end of '").Append(methodName).Append("' at ").Append(this.getNow()).ToString());
				}
				return ;
			}
			// A measurement held under the call id takes precedence: it is removed and, for a
			// non-negative client, stored under that client in place of any earlier entry.
			// Otherwise the client's own entry is used, which begin must have created under the
			// same client ID.
			ProfilerMeasurement pm = (ProfilerMeasurement) this._tempMeasm[id];
			if (pm != null)
			{
				this._tempMeasm.Remove(id);
				if (clientID >= 0)
					this._wsMeasm[clientID] = pm;
			}
			else
			{
				pm = (ProfilerMeasurement) this._wsMeasm[clientID];
			}
			if (this._methodsummary != null)
				this.endMethod(id, iSucceeded);
			pm.endCall(iSucceeded);
			// The name is read here, before the entry is removed at the end, so the log and trace
			// lines can include it.
			System.String methodname = ((System.String) this._activeMethods[id]);
			if (this._logMethodStream != null)
				this.logMethodStream(new System.Text.StringBuilder().Append("WSP: E ").Append(id).Append(" F ").Append(methodname).Append(" T ").Append(this.getNow()).ToString());
			if (_trace.isActivated())
			{
				System.String successful = "successful";
				if (!iSucceeded)
					successful = "unsuccessful";
				_trace.println(new System.Text.StringBuilder().Append("id=").Append(id).Append(" ").Append(successful).Append(" end of '").Append(methodname).Append("' at ").Append(this.getNow()).ToString());
			}
			this._activeMethods.Remove(id);
		}
		/// <summary>
		/// IPD calls record no method name and write no trace lines; with profiling off they return
		/// -1.
		/// </summary>
		public virtual long beginIPDMeasurement(int clientID, System.String methodName)
		{
			if (!this._profiling)
			{
				return - 1;
			}
			long id = this._nextId++;
			if (this._methodsummary != null)
				this.startMethod(id, methodName);
			if (this._logMethodStream != null)
				this.logMethodStream(new System.Text.StringBuilder().Append("WSP: S ").Append(id).Append(" F ").Append(methodName).Append(" T ").Append(this.getNow()).ToString());
			ProfilerMeasurement pm = null;
			if (clientID >= 0)
			{
				pm = this.getIPDMeasurements(clientID);
				if (pm == null)
				{
					pm = new ProfilerMeasurement();
					this._ipdMeasm[clientID] = pm;
				}
			}
			else
			{
				pm = new ProfilerMeasurement();
				this._tempMeasm[id] = pm;
			}
			pm.startCall();
			return id;
		}
		public virtual void  endIPDMeasurement(int clientID, long id, bool iSucceeded)
		{
			if (!this._profiling)
			{
				return ;
			}
			ProfilerMeasurement pm = (ProfilerMeasurement) this._tempMeasm[id];
			if (pm != null)
			{
				this._tempMeasm.Remove(id);
				if (clientID >= 0)
					this._ipdMeasm[clientID] = pm;
			}
			else
			{
				pm = (ProfilerMeasurement) this._ipdMeasm[clientID];
			}
			if (this._methodsummary != null)
				this.endMethod(id, iSucceeded);
			pm.endCall(iSucceeded);
			if (this._logMethodStream != null)
				this.logMethodStream(new System.Text.StringBuilder().Append("WSP: E ").Append(id).Append(" T ").Append(this.getNow()).ToString());
		}
		private System.String getNow()
		{
			return System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture);
		}
		
		private void  logMethodStream(System.String line)
		{
			if (this._logMethodStream != null)
			{                
				try
				{
					this._logMethodFile.Refresh();
					if (this._logMethodFile.Length > _maxsize)
					{
						this._logMethodStream.Close();
						System.String newname = java.lang.System.getProperty("profiler.method.logfile");
						// The new name is rebuilt from the property each time, with the next call
						// id placed before the first ".txt" (ignoring case) or appended at the
						// end. With id 42, "prof.txt" gives "prof42.txt" and "prof.log" gives
						// "prof.log42".
						int index = newname.ToLower().IndexOf(".txt", System.StringComparison.Ordinal);
						if (index < 0)
							newname = new System.Text.StringBuilder().Append(newname).Append(this._nextId).ToString();
						else
							newname = new System.Text.StringBuilder().Append(newname.Substring(0, index)).Append(this._nextId).Append(".txt").ToString();
						this._logMethodStream = new System.IO.FileStream(newname, System.IO.FileMode.Append);
						this._logMethodFile = new System.IO.FileInfo(newname);
					}
					// Each line is encoded with the system default encoding and flushed at once.
					// Any failure while rolling or writing is ignored, so the profiled call
					// carries on.
					byte[] lineBytes;
					lineBytes = System.Text.Encoding.Default.GetBytes(new System.Text.StringBuilder().Append(line).Append(_newline).ToString());
					this._logMethodStream.Write(lineBytes, 0, lineBytes.Length);
					this._logMethodStream.Flush();
				}
				
				
				catch 
				{
				}
			}
		}
		/// <summary>
		/// Keeps one measurement per method name across all clients and records which name the call
		/// id belongs to, for endMethod.
		/// </summary>
		private void  startMethod(long id, System.String methodname)
		{
			ProfilerMeasurement pm = (ProfilerMeasurement) this._methodsummary.get(methodname);
			if (pm == null)
			{
				pm = new ProfilerMeasurement();
				this._methodsummary.put(methodname, pm);
			}
			this._id2method[id] = methodname;
			pm.startCall();
		}
		/// <summary>
		/// Looks up the method name that startMethod recorded for the id and closes one call on
		/// that method's measurement.
		/// </summary>
		private void  endMethod(long id, bool succeeded)
		{
			System.String methodname = ((System.String) this._id2method[id]);
			ProfilerMeasurement pm = (ProfilerMeasurement) this._methodsummary.get(methodname);
			if (pm != null)
				pm.endCall(succeeded);
		}
	} //end of class
} //end of namespace
