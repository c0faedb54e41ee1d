// Part of the maker's framework (com.quavanex.catjsystem.catjsydynamicproxy), used by 016/021.
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;

namespace com.quavanex.catjsystem.catjsydynamicproxy
{
	/// <summary>
	/// Dynamic proxies: an object that implements the given interfaces and hands each call to an
	/// <see cref="InvocationHandler"/>. Built on the runtime's RealProxy; the object's own Equals
	/// compares proxies by identity, GetHashCode and ToString come from the handler.
	/// </summary>
	public class Proxy : RealProxy, System.Runtime.Remoting.IRemotingTypeInfo
	{
		private readonly System.Type[] _interfaces;
		private readonly InvocationHandler _handler;

		private Proxy(System.Type[] interfaces, InvocationHandler handler) : base(interfaces[0])
		{
			_interfaces = interfaces;
			_handler = handler;
		}

		public static object newProxyInstance(System.Type[] interfaces, InvocationHandler handler)
		{
			return new Proxy(interfaces, handler).GetTransparentProxy();
		}

		/// <summary>The handler of a proxy made by newProxyInstance.</summary>
		public static InvocationHandler getInvocationHandler(object proxy)
		{
			Proxy p = System.Runtime.Remoting.RemotingServices.GetRealProxy(proxy) as Proxy;
			if (p == null) throw new java.lang.IllegalArgumentException("not a proxy instance");
			return p._handler;
		}

		public static bool isProxyClass(object o) => System.Runtime.Remoting.RemotingServices.GetRealProxy(o) is Proxy;

		public override IMessage Invoke(IMessage msg)
		{
			IMethodCallMessage call = (IMethodCallMessage)msg;
			System.Reflection.MethodInfo method = (System.Reflection.MethodInfo)call.MethodBase;
			object[] args = call.Args;
			try
			{
				object ret;
				if (method.DeclaringType == typeof(object))
				{
					switch (method.Name)
					{
						case "Equals": ret = ReferenceEquals(GetTransparentProxy(), args[0]); break;
						case "GetHashCode": ret = _handler.GetHashCode(); break;
						case "GetType": ret = _interfaces[0]; break;
						default: ret = "Proxy[" + _handler + "]"; break;
					}
				}
				else
					ret = _handler.invoke(GetTransparentProxy(), method, args);
				return new ReturnMessage(ret, args, args.Length, call.LogicalCallContext, call);
			}
			catch (System.Reflection.TargetInvocationException e)
			{
				return new ReturnMessage(e.InnerException, call);
			}
			catch (System.Exception e)
			{
				return new ReturnMessage(e, call);
			}
		}

		public string TypeName
		{
			get { return _interfaces[0].AssemblyQualifiedName; }
			set { }
		}

		public bool CanCastTo(System.Type fromType, object o)
		{
			foreach (System.Type t in _interfaces)
				if (fromType.IsAssignableFrom(t)) return true;
			return fromType == typeof(object);
		}
	}
}
