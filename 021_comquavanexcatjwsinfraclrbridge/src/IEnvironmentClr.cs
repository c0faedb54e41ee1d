using System;
using System.Runtime.InteropServices;

namespace com.quavanex.catjwsinfra.clrbridge
{
	/// <summary>The CLR environment as native code drives it (implemented by EnvironmentClr).</summary>
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IEnvironmentClr
	{
		void setup(String clrVmOptions);
		void bind(IStubFactoryCpp factory);
		ICATJWSComInterface createClrBean(String javaBeanName);
		void setErrorInfo(int code, String catalog, String[] args);
	}
}
