/*
 * COM-facing wrapper that forwards bind and shutdown to the static ServerListener, so every
 * instance drives the same listener.
 */
using System;
using com.quavanex.catjwsinfra.catjwsicppdispatcher;

namespace com.quavanex.catjwsinfra.clrbridge
{
	public class ServerListenerClr : IServerListenerClr
	{
	    public ServerListenerClr()
		{
		}

		public void bind(String host, int port, String ssoToken)
		{
			ServerListener.bind(host,port,ssoToken);
		}
		
		public void shutdown()
		{
			ServerListener.shutdown();
		}
    }
}
