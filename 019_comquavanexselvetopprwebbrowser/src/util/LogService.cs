/*
 * Static front over one CATTrace for this class: activation switches it on or off, and debug and
 * error messages are printed the same way through it.
 */
using System;
namespace com.quavanex.selveto.pprwebbrowser.util
{
	
	public class LogService
	{
		private static com.quavanex.catjsystem.CATTrace _trace = com.quavanex.catjsystem.CATTrace.getTrace(typeof(LogService));
		public static void  activateTrace()
		{
			_trace.activate(true);
		}
		public static void  deactivateTrace()
		{
			_trace.activate(false);
		}
		public static void  logDebug(System.String traceMessage)
		{
			_trace.println(traceMessage);
		}
		
		public static void  logError(System.String traceMessage)
		{
			_trace.println(traceMessage);
		}
	} //end of class
} //end of namespace
