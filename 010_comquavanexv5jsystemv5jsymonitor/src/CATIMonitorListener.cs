using System;
using com.ms.vjsharp.cor;

namespace com.quavanex.catjsystem.catjsymonitor
{
	[JavaInterface]
	public interface CATIMonitorListener
	{
    	// Used to set up connection between monitor and monitorlistener
		void writeToClient(String message);
	}
} 
