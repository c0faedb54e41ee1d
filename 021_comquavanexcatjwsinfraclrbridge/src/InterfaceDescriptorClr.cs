/*
 * Wraps an InterfaceDescriptor for COM callers and exposes only its C++ interface name. The
 * constructor is internal, so instances are created only inside this assembly.
 */
using System;
using com.quavanex.catjwsinfra.catjwsicppdispatcher;

namespace com.quavanex.catjwsinfra.clrbridge
{
	public class InterfaceDescriptorClr : IInterfaceDescriptorClr
	{
	    private InterfaceDescriptor _descriptor;
		internal InterfaceDescriptorClr( InterfaceDescriptor descriptor )
		{
		    _descriptor = descriptor;
		}
		
		
		public String getCppInterface()
		{
			return _descriptor.getCppInterface();
		}
	}
}
