/*
 * Declares one creation hook that returns a new object or raises ConfigurationException.
 */
using com.ms.vjsharp.cor;

namespace com.quavanex.catjwsinfra.catjwsipool
{
	[JavaInterface]
	public interface PooledObjectFactory
	{
		[JavaThrownExceptions("1;com/quavanex/catjwsinfra/ConfigurationException;")]
		object createObject();
	}
}
