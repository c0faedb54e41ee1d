/*
 * Declares a service directory: look up one service by id or several by categorization, add
 * service records and remove them by id, with each call able to fail with CATServiceException.
 */
using com.ms.vjsharp.cor;

namespace com.quavanex.catjwsinfra.directory
{
	[JavaInterface]
	public interface IServiceDirectory
	{
		[JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
		ServiceInfo queryService(string serviceId);

		[JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
		ServiceInfo[] queryServices(CategorizationInfo[] categorizations);

		[JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
		void addServices(ServiceInfo[] services);

		[JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
		void removeServices(string[] serviceIds);
	}
}
