/*
 * IUnknown COM interface, implemented by CppSoapEngineClr, for pushing a message string.
 */
using System;
using System.Runtime.InteropServices;

namespace com.quavanex.catjwsinfra.clrbridge
{
	[GuidAttribute("58b27b02-a918-4d04-b8f3-144e225d4cb4")]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface ICppSoapEngineClr
	{
		void pushMessage(String message);
	}
}
