/*
 * Callback that is given the target object once an href reference is decoded.
 */
using System;
namespace com.quavanex.catjwsinfra.transport.soap
{
	public interface ISoapResolveCallback
	{
		void  resolve(System.Object value);
	}
}
