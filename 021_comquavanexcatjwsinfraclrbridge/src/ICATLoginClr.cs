/*
 * COM interfaces for login exits. The manager registers a C++ exit with a data value plus separate
 * login and proxy-login function values, and returns the CATILogin that unregister takes. The exit
 * performs either kind of login on a header.
 */
using System;
using System.Runtime.InteropServices;

using com.quavanex.catjsystem;

namespace com.quavanex.catjwsinfra.clrbridge
{
        [GuidAttribute("8f4c9b92-9748-4094-af3c-8a57bccb806a")]
        [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface ICATLoginClr
	{
		CATILogin register(ICATLoginCpp cppExit, long data, long loginFct, long proxyLoginFct);
		void unregister(CATILogin loginExit );
	}

        [GuidAttribute("7cfd610c-e676-49d0-8335-45614911ecb5")]
        [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface ICATLoginCpp
	{
		String[] login(String header,long data,long loginFct);
		String[] proxyLogin(String header,long data,long proxyLoginFct);
	}
}
