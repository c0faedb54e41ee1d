/*
 * Declares the client-side call path: a reflected method and its arguments go to a service URL and
 * may fail with CATServiceException.
 */
using com.ms.vjsharp.cor;
using java.lang.reflect;

namespace com.quavanex.catjwsinfra
{
	[JavaInterface]
	public interface IWsClientTransport
	{
		[JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
		object invoke(InterfaceDescriptor descriptor, Method javaMethod, object[] args, string serviceURL);
	}
}
