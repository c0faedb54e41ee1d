/*
 * Builds a dynamic proxy that implements the single service interface named by a
 * ServiceDescriptor, with this object registered as its invocation handler. createProxy constructs
 * the handler and returns only the proxy, which the constructor creates first and caches in
 * _proxy. The descriptor is stored after the proxy exists and is kept for the handler's use.
 */
namespace com.quavanex.catjwsinfra
{
	using com.quavanex.catjsystem;
	using com.quavanex.catjsystem.catjsydynamicproxy;

	[global::com.ms.vjsharp.cor.JavaInterfaces(@"1;com/quavanex/catjsystem/catjsydynamicproxy/InvocationHandler;")]
	public partial class GenericLocalProxy
		: global::com.quavanex.catjsystem.catjsydynamicproxy.InvocationHandler
	{
		private static readonly CATTrace _trace = CATTrace.getTrace(typeof(com.quavanex.catjwsinfra.GenericLocalProxy));

		object _proxy;
		ServiceDescriptor _descriptor;
		object _impl;

		[global::com.ms.vjsharp.cor.JavaThrownExceptions(@"1;com/quavanex/catjwsinfra/ConfigurationException;")]
		public static object createProxy(ServiceDescriptor descriptor)
		{
			return new com.quavanex.catjwsinfra.GenericLocalProxy(descriptor).getDynamicProxy();
		}

		[global::com.ms.vjsharp.cor.JavaFlags(0)]
		[global::com.ms.vjsharp.cor.JavaThrownExceptions(@"1;com/quavanex/catjwsinfra/ConfigurationException;")]
		public GenericLocalProxy(ServiceDescriptor descriptor)
		{
			global::System.Type[] interfaces;
			interfaces = new global::System.Type[1];
			// The interface is read from descriptor.getInterfaceDescriptor().getJavaClass() and
			// converted from a Java class to a .NET Type. A null descriptor fails here before any
			// field is set.
			interfaces[0] = global::java.lang.Class.ToType(descriptor.getInterfaceDescriptor().getJavaClass());
			_proxy = global::com.quavanex.catjsystem.catjsydynamicproxy.Proxy.newProxyInstance(interfaces, this);

			_descriptor = descriptor;
		}

		public virtual object getDynamicProxy()
		{
			// Returns the same proxy instance on every call.
			return _proxy;
		}

		[global::com.ms.vjsharp.cor.JavaFlags(4227077)]
		[global::com.ms.vjsharp.cor.JavaThrownExceptions(@"1;java/lang/CloneNotSupportedException;")]
		public virtual object MemberwiseClone()
		{
			global::com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}

		[global::com.ms.vjsharp.cor.JavaFlags(4227073)]
		public override string ToString()
		{
			return global::com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
	}
}
