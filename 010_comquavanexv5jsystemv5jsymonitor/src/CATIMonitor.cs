using System;
using com.ms.vjsharp.cor;

namespace com.quavanex.catjsystem.catjsymonitor
{
	[JavaInterface]
	public interface CATIMonitor
	{
		// Is messages of level 'level' must be traced ?
        bool isTracing(int level);

    	// Method to force an indent in trace messages
		// Format of the complete trace message is :
    	// date CallerThreadHostname [methodname] indent@date CallerThreadHostname methodname) text
    	// Note : Some fields might me empty et depend on options (bit mask)
    	// Bits :
    	// 	1 : date
    	// 	2 : CallerThread fill
    	// 	4 : Method name
    	//  8: Caller: method name
    	// 16 : CallerThreadHostname fill
		void traceIndent();

    	// Method to force an unindent in trace messages
		void traceUnindent();

    	// Method to suspend tracing until resume
		void traceSuspend();

    	// Method to resume tracing after a suspend
		void traceResume();

    	// Method to print Entry data (access level == level and text =
    	// "{package.}classname.methodname@version") and params
    	//@param text - full method name
    	//@param params - array of parameters
		void traceEntry(String text, Object[] @params);

    	// Method to print Exit message. Includes the inputted text and the returning value
    	// @param text - usually the fully qualified method name
    	// @param returnValue - return value of the method
		void traceExit(String text, Object returnValue);

    	// Method to print catched exception.
    	// @param text - text to print to the file
    	// @param exception - caught exception
		void traceException(String text, java.lang.Throwable exception);

    	// Method to print any text.
		void traceText(String text);

    	// Method to print the state of an object
    	// @param text - text to print to the file
    	//@param the value of type java.lang.Object to be traced
		void traceObject(String text, Object value);

    	// Method to print a counter state
    	// @param text - text to print to the file
    	// @param counterName - name of the counter registered in the trace
		void traceCounter(String text, String counterName);

    	// Method to print all the counters and their states
    	// @param text - text to print to the file
		void traceCounters(String text);

    	// Returns true if the monitor manager is accepting debug trace
    	// connections
		bool isDebugging();

    	// Methods to check point the calls in a remote debug
    	// @param name - checkpoint name
    	// @param checkPointObject - checkpoint object
		void checkPoint(String name, Object checkPointObject);

    	// Returns true if the monitor manager is accepting counter connections
		bool isCounting();

    	// Method to increment a counter. Initialize a new one if not exist
    	// @param counterName The counter name
		void counterIncrement(String counterName);

    	// Method to modify the value of a counter
    	// @param counterName - counter name
    	// @param counterValue - value to set
		void counterSetValue(String counterName, int counterValue);

    	// Method to modify the value of a counter
    	// @param counterName - counter name
    	// @param counterValue - value to set
		void counterSetValue(String counterName, double counterValue);

    	// Method to reset a counter
    	// @param counterName - counter name
		void counterReset(String counterName);
	}
}
