/*
 * Declares creation of one remote connection for a given SSO key.
 */
using com.quavanex.catjsystem.catjsysso;
using com.ms.vjsharp.cor;

namespace com.quavanex.catjwsinfra.catjwsicppdispatcher
{
	[JavaInterface]
	public interface IRemoteConnectionFactory
	{
		IRemoteConnection createRemoteConnection(SSOKey key);
	}
}
