/*
 * Lets a caller use a remote web service through an ordinary interface reference. createProxy
 * builds a GenericRemoteProxy, which creates a dynamic proxy for the descriptor's interface with
 * itself as handler, and returns only that proxy. Each call on the proxy reaches invoke. invoke
 * turns the .NET MethodInfo into a java.lang.reflect.Method, boxes primitive arguments into
 * java.lang wrappers, sends the call through the IWsClientTransport with the current service URL,
 * and unwraps a primitive result into a .NET value.
 */
namespace com.quavanex.catjwsinfra
{
	using com.quavanex.catjsystem;
	using com.quavanex.catjsystem.catjsydynamicproxy;

	// This is the remote proxy, implementing the dynamic proxy class.
	[global::com.ms.vjsharp.cor.JavaInterfaces(@"1;com/quavanex/catjsystem/catjsydynamicproxy/InvocationHandler;")]
	public class GenericRemoteProxy
		: global::com.quavanex.catjsystem.catjsydynamicproxy.InvocationHandler
	{
		[global::com.ms.vjsharp.cor.JavaFlags(8)]
		public static CATTrace _trace = CATTrace.getTrace(typeof(com.quavanex.catjwsinfra.GenericRemoteProxy));

		[global::com.ms.vjsharp.cor.JavaFlags(0)]
		public object _dynamicProxy;
		string _serviceURL;
		InterfaceDescriptor _descriptor;
		/// <summary>
		/// One transport serves every call made through this proxy; invoke hands it the interface
		/// descriptor, the method, the adjusted arguments and the URL.
		/// </summary>
		IWsClientTransport _transport;

		[global::com.ms.vjsharp.cor.JavaFlags(8)]
		[global::com.ms.vjsharp.cor.JavaThrownExceptions(@"1;com/quavanex/catjwsinfra/ConfigurationException;")]
		public static object createProxy(InterfaceDescriptor descriptor, string serviceUrl, global::com.quavanex.catjwsinfra.IWsClientTransport transport)
		{
			global::com.quavanex.catjwsinfra.GenericRemoteProxy networkProxy = new com.quavanex.catjwsinfra.GenericRemoteProxy(descriptor, serviceUrl, transport);
			// The handler object is not returned; callers hold only the proxy.
			return networkProxy._dynamicProxy;
		}

		[global::com.ms.vjsharp.cor.JavaThrownExceptions(@"1;com/quavanex/catjwsinfra/ConfigurationException;")]
		[global::com.ms.vjsharp.cor.JavaFlags(0)]
		public GenericRemoteProxy(InterfaceDescriptor descriptor, string serviceUrl, IWsClientTransport transport)
		{
			global::System.Type[] interfaces;
			interfaces = new global::System.Type[1];
			interfaces[0] = global::java.lang.Class.ToType(descriptor.getJavaClass());
			// The proxy implements exactly the one interface taken from the descriptor's Java
			// class.
			_dynamicProxy = global::com.quavanex.catjsystem.catjsydynamicproxy.Proxy.newProxyInstance(interfaces, this);

			_descriptor = descriptor;
			_serviceURL = serviceUrl;
			_transport = transport;
		}
		
		// Return a dynamic proxy object mimicking the local object.
		public virtual object getDynamicProxy()
		{
			return _dynamicProxy;
		}		
		
		public virtual string getServiceUrl()
		{
			return _serviceURL;
		}

		public virtual void setServiceUrl(string url)
		{
			_serviceURL = url;
		}

		// Interpose on the invocations of the dynamic proxy
		[global::com.ms.vjsharp.cor.JavaThrownExceptions(@"1;java/lang/Throwable;")]
		public virtual object invoke(object proxy, global::System.Reflection.MethodInfo method, object[] args)
		{
			global::java.lang.reflect.Method m;

			if (_trace.isActivated())
				_trace.println("GenericRemoteProxy.invoke(" + method.Name + ")");

			// Retrieve java.lang.reflect.Method object from standard .NET Method object
			global::System.Reflection.ConstructorInfo methodConstructor = typeof(global::java.lang.reflect.Method).GetConstructor(
				global::System.Reflection.BindingFlags.Instance | global::System.Reflection.BindingFlags.NonPublic,
				null,
				new global::System.Type[] { method.GetType() },
				null);
			// The Method wrapper is built through a non-public constructor of
			// java.lang.reflect.Method, found by reflection with the runtime type of the incoming
			// MethodInfo as its parameter type.
			m = (global::java.lang.reflect.Method)methodConstructor.Invoke(new object[] { method });

			// Hack to support boxing of primitives

			global::java.lang.Class[] parameterTypes = m.getParameterTypes();
			bool needsConversion = false;

			// The scan stops at the first primitive parameter. When no parameter is primitive,
			// including a method with no parameters, args goes to the transport as received.
			for (int i = 0; i < parameterTypes.Length; ++i)
			{
				if (parameterTypes[i].isPrimitive())
				{
					needsConversion = true;
					break;
				}
			}

			// Ajust arguments here if any primitive needs boxing
			if (needsConversion)
			{
				// For f(int, String) called with {5, "x"}, targs becomes {Integer(5), "x"};
				// non-primitive arguments are copied across unchanged.
				object[] targs = new object[args.Length];
				for (int i = 0; i < parameterTypes.Length; ++i)
				{
					if (parameterTypes[i].isPrimitive())
					{
						// bool
						if (args[i] is bool)
						{
							// Booleans map to the shared TRUE and FALSE instances rather than new
							// wrapper objects.
							targs[i] = ((bool)args[i])
											? global::java.lang.Boolean.TRUE
											: global::java.lang.Boolean.FALSE;
						}
						// sbyte
						else if (args[i] is sbyte)
						{
							targs[i] = new global::java.lang.Byte((sbyte)args[i]);
						}
						// char
						else if (args[i] is char)
						{
							targs[i] = new global::java.lang.Character((char)args[i]);
						}
						// short
						else if (args[i] is short)
						{
							targs[i] = new global::java.lang.Short((short)args[i]);
						}
						// int
						else if (args[i] is int)
						{
							targs[i] = new global::java.lang.Integer((int)args[i]);
						}
						// long
						else if (args[i] is long)
						{
							targs[i] = new global::java.lang.Long((long)args[i]);
						}
						// float
						else if (args[i] is float)
						{
							targs[i] = new global::java.lang.Float((float)args[i]);
						}
						// double
						else if (args[i] is double)
						{
							targs[i] = new global::java.lang.Double((double)args[i]);
						}
					}
					else
						targs[i] = args[i];
				}
				// From here on the transport sees the wrapped arguments in place of the originals.
				args = targs;
			}

			object result;			
			// _serviceURL is read at call time, so a setServiceUrl call redirects every later
			// invocation of this proxy.
			result = _transport.invoke(_descriptor, m, args, _serviceURL);

			// Hack to support unboxing of primitives
			if (m.getReturnType().isPrimitive())
			{
				// For a primitive return type, the java.lang wrapper is unwrapped so the proxy's
				// caller gets the declared value type; Integer(42) becomes int 42. A result of any
				// other type is returned unchanged.
				if (result is global::java.lang.Boolean)
				{
					result = ((global::java.lang.Boolean)result).booleanValue();
				}
				else if (result is global::java.lang.Byte)
				{
					result = ((global::java.lang.Byte)result).byteValue();
				}
				else if (result is global::java.lang.Character)
				{
					result = ((global::java.lang.Character)result).charValue();
				}
				else if (result is global::java.lang.Short)
				{
					result = ((global::java.lang.Short)result).shortValue();
				}
				else if (result is global::java.lang.Integer)
				{
					result = ((global::java.lang.Integer)result).intValue();
				}
				else if (result is global::java.lang.Long)
				{
					result = ((global::java.lang.Long)result).longValue();
				}
				else if (result is global::java.lang.Float)
				{
					result = ((global::java.lang.Float)result).floatValue();
				}
				else if (result is global::java.lang.Double)
				{
					result = ((global::java.lang.Double)result).doubleValue();
				}
			}
			return result;
		}

		[global::com.ms.vjsharp.cor.JavaFlags(4227077)]
		[global::com.ms.vjsharp.cor.JavaThrownExceptions(@"1;java/lang/CloneNotSupportedException;")]
		public virtual object MemberwiseClone()
		{
			global::com.ms.vjsharp.lang.ObjectImpl.clone(this);
			// Shallow copy: the clone shares the transport, descriptor and dynamic proxy with the
			// original.
			return base.MemberwiseClone();
		}

		[global::com.ms.vjsharp.cor.JavaFlags(4227073)]
		public override string ToString()
		{
			return global::com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
	}
}
