/*
 * Runs one named trace channel: the trace methods turn entries, exits, exceptions, text and object
 * dumps into single formatted lines and hand each line to every subscribed listener through
 * CATMonitorManager.writeMessage. A line is produced only while bTrace is set, bSuspend is clear
 * and at least one listener has been added with addListener. traceFormat's bits choose the header
 * fields, and indent sets the leading spaces. checkPoint separately blocks the calling thread for
 * the debug client. counterSetValue keeps per-name CATMonitorCounter statistics in counters while
 * bCounting is set.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using java.io;
using java.lang;
using java.util;
using java.text;
using Monitor = System.Threading.Monitor;

namespace com.quavanex.catjsystem.catjsymonitor
{
	
	public class CATMonitor:CATIMonitor, CATIMonitorConstants
	{
		/// <summary>
		/// Static, so every monitor shares it for the date header field.
		/// </summary>
		public static java.text.SimpleDateFormat traceDateFormatter;
		private const System.String ENTERING = "Entering...";
		private const System.String EXITING = "Exiting...";
		private const System.String EXCEPTION = "Exception...";
		private const System.String PARAM = "param ";
		private const System.String RETURNVALUE = "return value=";
		private const System.String OBJECTDUMP = "Object dump...";
		private System.String traceName;
		public bool bTrace;
		public bool bDebugging;
		public bool bCounting;
		public int traceLevel = 0;
		public int indent;
		/// <summary>
		/// Bitmask that formatMessage tests against the TRACEHOST, TRACEDATE, TRACETHREAD,
		/// TRACENAME and TRACECALLER flags to pick which header fields a line gets.
		/// </summary>
		public int traceFormat = 11;
		/// <summary>
		/// One extractor shared by all monitors; formatMessage sets its depth before each use.
		/// </summary>
		private static CATMonitorCallerExtract callerExtract;
		/// <summary>
		/// A Throwable kept per monitor and refilled in formatMessage, so the caller can be read
		/// from its printed stack trace.
		/// </summary>
		private java.lang.Throwable stackProvider;
		/// <summary>
		/// Listeners that receive each formatted line; addListener keeps each one in it at most
		/// once.
		/// </summary>
		private java.util.Vector subscriber;
		public java.util.Hashtable counters;
		/// <summary>
		/// While set, the trace methods produce nothing, without changing bTrace or the listeners.
		/// </summary>
		private bool bSuspend = false;
		
		static CATMonitor()
		{
			{
				traceDateFormatter = new SimpleDateFormat("yyyy/MM/dd HH:mm:ss:SSS");
				callerExtract = new CATMonitorCallerExtract();
			}
		}


        /// <summary>
        /// Written into the line header when traceFormat has the TRACEHOST bit.
        /// </summary>
        static private System.String hostName = null;
	public CATMonitor(System.String traceName)
		{
                this.bDebugging = false;
			this.traceName = traceName;
			this.stackProvider = new java.lang.Throwable();
			this.subscriber = new java.util.Vector();
			this.counters = new java.util.Hashtable();
		}
		
		public virtual bool isTracing(int level)
		{
                // Only this method compares traceLevel; the trace methods below test the flags and
                // the listeners but no level.
                return bTrace && level <= traceLevel && !subscriber.isEmpty();
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		public virtual void  traceIndent()
		{
			indent++;
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		public virtual void  traceUnindent()
		{
			// Indent may go below zero; formatMessage then adds no spaces.
			indent--;
		}
		public virtual void  traceSuspend()
		{
			bSuspend = true;
		}
		public virtual void  traceResume()
		{
			bSuspend = false;
		}
		public virtual void  traceEntry(System.String text, object[] @params)
		{
			if (bTrace && !bSuspend && !subscriber.isEmpty())
			{
				System.String paramsStr = null;
				if (@params != null)
				{
					// For params {5, "x"} the suffix becomes "param 0=5,param 1=x"; a null array
					// leaves no suffix, and an empty one gives an empty suffix.
					java.lang.StringBuffer builder = new java.lang.StringBuffer();
					for (int i = 0; i < @params.Length; i++)
					{
						builder.append(PARAM);
						builder.append(i);
						builder.append('=');
						builder.append(@params[i]);
						if (i < @params.Length - 1)
							builder.append(',');
					}
					paramsStr = builder.ToString();
				}
				// Depth 3 tells formatMessage which line of its captured stack trace to report as
				// the caller.
				formatMessage(ENTERING, text, paramsStr, 3);
			}
		}
		public virtual void  traceExit(System.String text, object returnValue)
		{
			if (bTrace && !bSuspend && !subscriber.isEmpty())
			{
				System.String returnStr = null;
				// A null return value leaves no suffix, so the line shows only the marker and
				// text.
				if (returnValue != null)
				{
					java.lang.StringBuffer builder = new java.lang.StringBuffer(RETURNVALUE);
					builder.append(returnValue);
					returnStr = builder.ToString();
				}
				
				formatMessage(EXITING, text, returnStr, 3);
			}
		}
		public virtual void  traceException(System.String text, java.lang.Throwable exception)
		{
			if (bTrace && !bSuspend && !subscriber.isEmpty())
			{
				java.io.StringWriter writer = new java.io.StringWriter();
				// The whole printed stack trace, line breaks included, becomes the message suffix.
				exception.printStackTrace(new java.io.PrintWriter(writer));
				formatMessage(EXCEPTION, text, writer.ToString(), 3);
			}
		}
		
		public virtual void  traceText(System.String text)
		{
			if (bTrace && !bSuspend && !subscriber.isEmpty())
				formatMessage(null, text, null, 3);
		}
		public virtual void  traceObject(System.String text, object value)
		{
			if (bTrace && !bSuspend && !subscriber.isEmpty())
				formatMessage(OBJECTDUMP, (value != null?value.ToString():"null"), null, 3);
		}
		public virtual void  traceCounter(System.String text, System.String counterName)
		{
			if (bTrace && !bSuspend && bCounting && !subscriber.isEmpty())
			{
			}
		}
		public virtual void  traceCounters(System.String text)
		{
			if (bTrace && !bSuspend && bCounting && !subscriber.isEmpty())
			{
			}
		}
		public virtual bool isDebugging()
		{
			return bDebugging;
		}
		// Sends the object to the debug client as checkpoint <number> and holds the calling thread
		// there, running the client's EXE commands on the object, until a WKP wakes it up.
		public virtual void  checkPoint(System.String name, object checkPointObject)
		{
			// Nothing is sent and the thread does not block unless debugging is on and a debug
			// listener is registered.
			CATIMonitorListener debugClient = CATMonitorManager.getDebugListener();
			if (!bDebugging || debugClient == null)
				return;
			java.io.StringWriter stack = new java.io.StringWriter();
			// A fresh Throwable captures the stack of this call, so the client sees where the
			// checkpoint was hit.
			new java.lang.Throwable().printStackTrace(new java.io.PrintWriter(stack));
			CATMonitorObjectStreamer streamer = new CATMonitorObjectStreamer(checkPointObject);
			CATMonitorSnippet snippet = new CATMonitorSnippet(streamer, name);
			// The lock is taken before registering, so the waits below hold snippet's monitor;
			// waiting releases it, which lets other threads queue commands and wake this thread.
			lock (snippet)
			{
				int num = CATMonitorManager.registerCheckPoint(snippet);
				try
				{
					debugClient.writeToClient(CATIMonitorConstants_Fields.CHECKPOINTMARKER + num + " " + name + " " + streamer.stream(stack.ToString()));
					while (true)
					{
						// Each wake-up runs the queued events; a wake-up with none queued ends the
						// checkpoint.
						com.ms.vjsharp.lang.ObjectImpl.wait(snippet);
						java.util.Enumeration events = snippet.getEvents();
						if (!events.hasMoreElements())
							break;
						while (events.hasMoreElements())
						{
							object[] evt = (object[]) events.nextElement();
							// Each event is an array holding the command text and the listener
							// that sent it.
							snippet.execute((System.String) evt[0], (CATIMonitorListener) evt[1]);
						}
						// Clearing after execution keeps the same commands from running again on
						// the next wake-up.
						snippet.removeEvents();
					}
				}
				finally
				{
					// Runs even when writing or executing throws, so the checkpoint number is
					// always released.
					CATMonitorManager.unRegisterCheckPoint(num);
				}
			}
		}
		public virtual bool isCounting()
		{
			return bCounting;
		}
		public virtual void  counterIncrement(System.String counterName)
		{
			if (bCounting)
			{
			}
		}
		public virtual void  counterSetValue(System.String counterName, int counterValue)
		{
			if (bCounting)
			{
				// The first value for a name creates its counter, so no separate registration step
				// is needed.
				CATMonitorCounter counter = (CATMonitorCounter) counters.get(counterName);
				if (counter == null)
				{
					counter = new CATMonitorCounter();
					counters.put(counterName, counter);
				}
				counter.setValue(counterValue);
			}
		}
		public virtual void  counterSetValue(System.String counterName, double counterValue)
		{
			if (bCounting)
			{
			}
		}
		public virtual void  counterReset(System.String counterName)
		{
			if (bCounting)
			{
			}
		}
	
		private void  formatMessage(System.String prefix, System.String text, System.String suffix, int depth)
		{
			if (subscriber.size() > 0)
			{
				java.lang.StringBuffer buff = new java.lang.StringBuffer(256);
				// Line layout: marker, then each enabled header field and a space, then
				// indentation, then prefix, text and suffix, each present part followed by a
				// space, ending in CR LF.
				buff.append(CATIMonitorConstants_Fields.TRACEMARKER);
				
				if ((traceFormat & CATIMonitorConstants_Fields.TRACEHOST) != 0)
				{
					buff.append(CATMonitor.hostName);
					buff.append(' ');
				}
				
				if ((traceFormat & CATIMonitorConstants_Fields.TRACEDATE) != 0)
				{
					buff.append(traceDateFormatter.format(new java.util.Date()));
					buff.append(' ');
				}

				if ((traceFormat & CATIMonitorConstants_Fields.TRACETHREAD) != 0)
				{
					buff.append(java.lang.Thread.currentThread().getName());
					buff.append(' ');
				}
				
				if ((traceFormat & CATIMonitorConstants_Fields.TRACENAME) != 0)
				{
					buff.append(traceName);
					buff.append(' ');
				}
				
				if ((traceFormat & CATIMonitorConstants_Fields.TRACECALLER) != 0)
				{
				// Holding stackProvider's lock makes refilling, setting the depth, printing and
				// reading the caller one step for this monitor.
				lock (stackProvider)
                                {
				    stackProvider.fillInStackTrace();
				    callerExtract.setDepth(depth);
				    stackProvider.printStackTrace(callerExtract);
				    buff.append(callerExtract.getValue());
                                }
					buff.append(' ');
				}
				
				// indent
				int indentWidth = System.Math.Min(indent, CATIMonitorConstants_Fields.MAXINDENT);
				// One space per indent level, capped at MAXINDENT; a zero or negative indent adds
				// none.
				for (int i = 0; i < indentWidth; i++)
					buff.append(' ');
				
				// message?
				if (prefix != null)
				{
					buff.append(prefix);
					buff.append(' ');
				}
				if (text != null)
				{
					buff.append(text);
					buff.append(' ');
				}
				if (suffix != null)
				{
					buff.append(suffix);
					buff.append(' ');
				}
				
				buff.append("\r\n");
				java.util.Enumeration subscribers = subscriber.elements();
				while (subscribers.hasMoreElements())
				{
					CATIMonitorListener listener = (CATIMonitorListener) subscribers.nextElement();
					// Every listener gets the same text, in subscription order.
					CATMonitorManager.writeMessage(listener, buff.ToString());
				}
			}
		}
		
		[MethodImpl(MethodImplOptions.Synchronized)]
		public virtual void  addListener(CATIMonitorListener listener)
		{
			// Adding a listener that is already present does nothing, so it never receives a line
			// twice.
			if (!subscriber.contains(listener))
				subscriber.addElement(listener);
		}
		
		[MethodImpl(MethodImplOptions.Synchronized)]
		public virtual void  removeListener(CATIMonitorListener listener)
		{
			// Removing a listener that is absent does nothing.
			if (subscriber.contains(listener))
				subscriber.removeElement(listener);
		}
		
		public override System.String ToString()
		{
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
	}
}
