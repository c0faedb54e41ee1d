/*
 * Declares the two IUnknown COM interfaces, each with a fixed GUID, for cookie filtering. A
 * manager registers a C++ filter exit with two long values and later unregisters the
 * CATICookieFilter it returned, and the exit filters cookie arrays.
 */
using System;
using System.Runtime.InteropServices;

using com.quavanex.catjsystem;

namespace com.quavanex.catjwsinfra.clrbridge
{
        [GuidAttribute("46511227-520c-47e3-9f7a-6c5b4fdd838f")]
        [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
		public interface ICATCookieFilterManagerClr
		{
		    CATICookieFilter register( ICATCookieFilterCpp cppExit,long data, long cookieFilterFct );
		    void unregister( CATICookieFilter cookieFilterExit  );    
		}

        [GuidAttribute("1b091574-1ae4-41b3-aef6-3a0ac88ed2b9")]
        [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
		public interface ICATCookieFilterCpp
		{
		    String[] filterCookies(String[] cookies, long data, long filterFct );
		}
}
