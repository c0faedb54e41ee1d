using System;
using System.Runtime.InteropServices;

namespace com.quavanex.catjwsinfra.clrbridge
{
	/// <summary>Starts and stops the ServerManager (implemented by ServerManagerLauncherClr).</summary>
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IServerManagerLauncherClr
	{
		void start(int port);
		void stop();
	}
}
