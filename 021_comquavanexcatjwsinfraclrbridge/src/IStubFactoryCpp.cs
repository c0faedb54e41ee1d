using System;
using System.Runtime.InteropServices;

namespace com.quavanex.catjwsinfra.clrbridge
{
	/// <summary>Native factory of the COM stubs that CLR proxies call (given to EnvironmentClr.bind).</summary>
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IStubFactoryCpp
	{
		object createStub(String clsid, String stubName, String stubLibraryName);
	}
}
