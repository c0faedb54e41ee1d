using System;
using System.Runtime.InteropServices;

namespace com.quavanex.catjwsinfra.clrbridge
{
	/// <summary>Connects the process to a C++ dispatcher (implemented by ServerListenerClr).</summary>
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IServerListenerClr
	{
		void bind(String host, int port, String ssoToken);
		void shutdown();
	}
}
