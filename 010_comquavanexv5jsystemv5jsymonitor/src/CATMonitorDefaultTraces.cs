using System;
using java.lang;

namespace com.quavanex.catjsystem.catjsymonitor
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
		// Reads a trace configuration: one "traceName [level]" per line, '#' starts a comment.
		// Each named trace is activated and written to standard output by this listener.
		public virtual void  initTraces(System.String file)
		{
			java.io.BufferedReader reader = new java.io.BufferedReader(new java.io.FileReader(file));
			try
			{
				System.String line;
				while ((line = reader.readLine()) != null)
				{
					java.util.StringTokenizer st = new java.util.StringTokenizer(line, " \t");
					if (!st.hasMoreTokens())
						continue;
					System.String name = st.nextToken();
					if (name.StartsWith("#"))
						continue;
					int level = st.hasMoreTokens() ? java.lang.Integer.parseInt(st.nextToken()) : 1;
					CATMonitorManager.activateTrace(name, level, true);
					((CATMonitor) CATMonitorManager.get(name)).addListener(this);
				}
			}
			finally
			{
				reader.close();
			}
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
