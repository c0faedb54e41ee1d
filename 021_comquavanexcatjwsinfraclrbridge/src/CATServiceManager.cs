/*
 * Declares the IUnknown COM interfaces for service lookup. The manager finds one service by name,
 * several by category keys and values, or the interface descriptor for a name. ICATJWSComInterface
 * is the common type of the returned services and reports a COM IID.
 */
using System;
using System.Runtime.InteropServices;

namespace com.quavanex.catjwsinfra.clrbridge
{
	[GuidAttribute("f0ce91d9-ce1a-4a37-8d7c-3228f5f1589e")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface ICATServiceManagerClr
	{
		ICATJWSComInterface findService( String iServiceName );
		ICategorizedServiceClr[] findServices( String[] categoryKeys, String[] categoryValues );
		IInterfaceDescriptorClr getInterface( String iServiceName );
	}

        [GuidAttribute("df5895d1-de3d-4e0d-9c0f-1b311f0a0daa")]
        [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
        public interface ICATJWSComInterface
        {
            /// <summary>
            /// GenericClrProxy answers this call itself with the GuidAttribute value of its COM
            /// type.
            /// </summary>
            String getComIID();
        }

	
	[GuidAttribute("9ae88cac-383a-4804-8b1c-164f96b13665")]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface ICategorizedServiceClr
	{
		String getId();
		ICATJWSComInterface getProxy();
		String[] getCategoryNames();
		String getCategoryValue(String categoryKey);
	}
}
