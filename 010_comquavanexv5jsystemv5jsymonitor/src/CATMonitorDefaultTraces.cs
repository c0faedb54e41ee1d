using System;
using java.lang;

namespace com.quavanex.v5jsystem.v5jsymonitor
{
	
	/// <summary>
	/// Listener that writes each trace line to standard output as is; lines already end in CRLF, so
	/// print is used rather than println.
	/// </summary>
	public class CATMonitorDefaultTraces:CATIMonitorListener,CATIMonitorConstants
	{
		public CATMonitorDefaultTraces()
		{
		}
		public virtual void  writeToClient(System.String message)
		{
			java.lang.System.@out.print(message);
		}

		public override System.String ToString()
		{
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
	}
}
