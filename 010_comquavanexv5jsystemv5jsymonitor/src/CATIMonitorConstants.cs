using System;
using com.ms.vjsharp.cor;

namespace com.quavanex.catjsystem.catjsymonitor
{
	[JavaInterface]
	public interface CATIMonitorConstants
	{
	}

	// the interface's constants (interfaces hold no constants on net48)
	public static class CATIMonitorConstants_Fields
	{

		// Indent in trace messages
		// Note :  The max indent may be changed. If threads are present
		// (typically for Servers) you can set it to more than 40.
		public const int MAXINDENT = 40;

		// Maximum number of tracing levels
		public const int MAXLEVEL = 999;

		// Bit masks for trace format parameters
		public const int TRACEDATE = 1;
		public const int TRACETHREAD = 2;
		public const int TRACENAME = 4;
		public const int TRACECALLER = 8;
		public const int TRACEHOST = 16;

		// Trace marker, indicating that the rest of the string is actually a child trace entity (from client to server)
		public const String TRACEMARKER = "TRC ";

		// Trace marker, indicating that the rest of the string is actually a 1st connection message (from server to client)
		public const String CHECKPOINTMARKER = "CKP ";

		// State marker, indicating that the rest of the string is actually state information (from server to client)
		public const String STATEMARKER = "STA ";

		// Set state marker (from client to server)
		public const String SETMARKER = "SET ";

		// Get monitors marker (from client to server)
		public const String GETMONITORSMARKER = "GTM ";
		public const String WAKEUPMARKER = "WKP ";
		public const String EXECUTEMARKER = "EXE ";
		public const String RESULTMARKER = "RES ";
		public const String SETFORMATMARKER = "SFM ";
		public const String GETFORMATMARKER = "GFM ";
		public const String SUBSCRIBEMARKER = "SBC ";
		public const String GETOBJECTMARKER = "GTO ";
		public const String GETCOUNTERSMARKER = "GCN ";
	}

}
