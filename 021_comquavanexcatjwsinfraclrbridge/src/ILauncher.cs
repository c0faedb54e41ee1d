using System;
using System.Runtime.InteropServices;

namespace com.quavanex.catjwsinfra.clrbridge
{
	/// <summary>Runs a managed program with the assemblies of the install path (implemented by Launcher).</summary>
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface ILauncher
	{
		void launch(String exePath, String[] args);
	}
}
