// Part of the maker's framework (com.quavanex.catjsystem.catjsydynamicproxy), used by 016/021.
namespace com.quavanex.catjsystem.catjsydynamicproxy
{
	/// <summary>Receives every interface call made on a proxy built by <see cref="Proxy.newProxyInstance"/>.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface InvocationHandler
	{
		object invoke(object proxy, System.Reflection.MethodInfo method, object[] args);
	}
}
