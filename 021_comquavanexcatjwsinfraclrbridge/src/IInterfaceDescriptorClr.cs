using System;
using System.Runtime.InteropServices;

namespace com.quavanex.catjwsinfra.clrbridge
{
	/// <summary>What native callers see of an interface descriptor (implemented by InterfaceDescriptorClr).</summary>
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IInterfaceDescriptorClr
	{
		String getCppInterface();
	}
}
