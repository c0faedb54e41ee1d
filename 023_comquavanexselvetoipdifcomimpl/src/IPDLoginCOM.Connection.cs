// The connection half of IPDLoginCOM: the three helpers that findServer calls.
using System;

namespace com.quavanex.selveto.ipdifcomimpl
{
	using PPRIPDNoServerException = com.quavanex.selveto.pprwebbrowser.exception.PPRIPDNoServerException;

	public partial class IPDLoginCOM
	{
		/// <summary>
		/// The server asks client modules to authenticate themselves before they get a connection; this
		/// web service holds no module signature, so no connection is made.
		/// </summary>
		private EPPOOLINGSERVERLib.IEPServerConnection GetSecureServerConn(EPPOOLINGSERVERLib.EPPoolingServerClass iPooling, EPPOOLINGSERVERLib.EPDCOMConnectionMode iMode, EPPOOLINGSERVERLib.tagEPInfoProvidedClient iInfoClient)
		{
			throw new PPRIPDNoServerException("Cannot connect to IPD Server: the server requires client module authentication.");
		}

		/// <summary>The pooling server serves the connection of this process ("machine", "process id") itself.</summary>
		private EPPOOLINGSERVERLib.IEPServerConnection getServerConn(EPPOOLINGSERVERLib.EPPoolingServerClass iPooling, EPPOOLINGSERVERLib.EPDCOMConnectionMode iMode, EPPOOLINGSERVERLib.tagEPInfoProvidedClient iInfoClient)
		{
			return iPooling;
		}

		/// <summary>The IPD server behind the connection, wrapped for this client.</summary>
		private IPDServerCOM getIPDServer()
		{
			IPDSERVERLib.IEPIPDServer server = _serverConnection as IPDSERVERLib.IEPIPDServer;
			if (server == null)
				throw new PPRIPDNoServerException("Cannot start IPD Server: the connection gives no IPD server.");
			return new IPDServerCOM(getClientID(), server);
		}
	}
}
