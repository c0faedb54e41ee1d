/*
 * Declares handling of one request against a service object and its descriptor, failing with
 * IOException.
 */
using com.ms.vjsharp.cor;
using java.io;

namespace com.quavanex.catjwsinfra
{
	[JavaInterface]
	public interface IWsServerTransport
	{
		[JavaThrownExceptions("1;java/io/IOException;")]
		void invoke(IWsRequest request, object service, ServiceDescriptor descriptor);
	}
}
