/*
 * Declares a socket connection to a remote host: init opens it from a host, port, token and wait
 * limit, beginService and endService bracket use, and it reports transactions, mean service time,
 * free state and mapped host.
 */
using com.quavanex.catjsystem.catjsysso;
using com.ms.vjsharp.cor;
using java.io;
using java.net;

namespace com.quavanex.catjwsinfra.catjwsicppdispatcher
{
	[JavaInterface]
	public interface IRemoteConnection
	{
		void beginService();

		void endService();

		long getMeanServiceTime();

		int getNumberOfTransactions();

		string getName();

		bool isFree();

		void setSocket(Socket socket);

		bool init(SocketManager mngr, string hostName, int port, string ssoToken, int maxTimeToWait);

		InputStream getInputStream();

		OutputStream getOutputStream();

		void close();

		bool mapHost(RemoteHost host);

		void setSSOKey(SSOKey ssokey);

		RemoteHost getMappedHost();
	}
}
