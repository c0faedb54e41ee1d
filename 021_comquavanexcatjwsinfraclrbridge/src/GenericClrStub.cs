/*
 * Lets code typed against a Java interface call a C++ component. The class is a RealProxy over the
 * Java interface, and its transparent proxy routes every call into Invoke. The constructor asks
 * EnvironmentClr.createStub, and through it the factory bound there, for the COM stub named by the
 * class ID and stub names. It also indexes by name the methods of the Java interface and of the C#
 * type. Invoke converts the Java arguments to C# types, calls the C# method of the same name on
 * the stub, converts arguments and result back, and packs them into a ReturnMessage.
 */
using System;
using System.Reflection;
using System.Runtime.Remoting.Proxies;
using System.Runtime.Remoting.Messaging;

using com.quavanex.catjsystem;

using com.quavanex.catjwsinfra.catjwsicppdispatcher;
using com.quavanex.catjwsinfra.clrbridge;

using com.quavanex.catjsystem.catjsydynamicproxy;

namespace com.quavanex.catjwsinfra.clrbridge
{
    public class GenericClrStub : RealProxy
    {
        private static CATTrace _trace = CATTrace.getTrace("CppDispatcher");

        // Interfaces
        private Type _comType;
        private Type _javaType;

        // C++ types
        private Object _target;
        
        private System.Collections.Hashtable _methodNameToJavaMethodInfo;
        private System.Collections.Hashtable _methodNameToCsMethodInfo;

        public GenericClrStub(Type javaType, Type comType,
                              String clsid, String comStubName, String comStubLibraryName )
        : base(javaType)
        {
            if ( _trace.isActivated() )
            {
                _trace.println("Instantiating V5 C++ component");
                _trace.println("CLSID = " + clsid);			
                _trace.println("COM stub name = " + comStubName);			
                _trace.println("COM stub library = " + comStubLibraryName);
            }
            // A failure to create the stub is traced only when tracing is on. _target then stays
            // null and construction still completes.
            try
            {
	            _target    = EnvironmentClr.createStub(clsid,comStubName,comStubLibraryName);
	        }
	        catch(Exception e)
	        {
	            if(_trace.isActivated())
	              _trace.println(e.ToString());
	        }

            _javaType = javaType;
            _comType = comType;

		// Methods are cached by name only, so of overloaded methods the last one listed wins.
        _methodNameToJavaMethodInfo = new System.Collections.Hashtable();
        MethodInfo[] javaMethodInfos = _javaType.GetMethods();
        foreach(MethodInfo javaMethodInfo in javaMethodInfos)
        {
            _methodNameToJavaMethodInfo[javaMethodInfo.Name] = javaMethodInfo;
            ClrConverter.createConvertersForMethod(javaMethodInfo);
        }

        _methodNameToCsMethodInfo = new System.Collections.Hashtable();
        // These are the methods of _comType itself, not of the interfaces it implements.
        MethodInfo[] csMethodInfos = _comType.GetMethods();
        foreach(MethodInfo csMethodInfo in csMethodInfos)
        {
            _methodNameToCsMethodInfo[csMethodInfo.Name] = csMethodInfo;
        }

		}

		public override IMessage Invoke( IMessage message )
		{
	        try
	        {
	            IMethodCallMessage methodMessage = (IMethodCallMessage) message;

				if ( _trace.isActivated() )
					_trace.println("GenericClrStub.Invoke(" + methodMessage.MethodName + ")");		

					ReturnMessage returned = null;

					// GetType is answered with the Java interface type and not forwarded to the
					// stub.
					if(methodMessage.MethodName.Equals("GetType")){
						returned = new ReturnMessage( _javaType,
								methodMessage.Args,
								0,
								null,
								methodMessage );
					}
					else
					{
						// Commune with java
						Object[] javaArgs;
						javaArgs = methodMessage.Args;

						Object[] clrArgs = new Object[javaArgs.Length];

						MethodInfo javaMethodInfo = (MethodInfo)_methodNameToJavaMethodInfo[methodMessage.MethodName];
						MethodInfo csMethodInfo = (MethodInfo)_methodNameToCsMethodInfo[methodMessage.MethodName];
						ParameterInfo[] javaParameters = javaMethodInfo.GetParameters();
						ParameterInfo[] csParameters = csMethodInfo.GetParameters();
						// Arguments are paired with parameters by index. Conversion here runs from
						// Java to C#, the opposite direction of GenericClrProxy. Example: a call
						// with one argument builds clrArgs[0] from javaArgs[0] using the Java and
						// C# types of parameter 0.
						for (int i=0; i < javaArgs.Length; ++i)
						{
							Type javaType = javaParameters[i].ParameterType;
							Type csType = csParameters[i].ParameterType;
							ClrConverter.buildFromJava( javaArgs[i], javaType, ref clrArgs[i], csType);
						}

						// so, everything ok ?
						try
						{
							// transfer data
							Object returnObj= null;
							Object result = csMethodInfo.Invoke(_target,clrArgs);

							// Back to the calling program
							for (int i=0; i < javaArgs.Length; ++i)
							{
								Type javaType = javaParameters[i].ParameterType;
								Type csType = csParameters[i].ParameterType;
								ClrConverter.convertToJava(clrArgs[i], csType, ref javaArgs[i], javaType);
							}

							// Return value, if any.
							if (!javaMethodInfo.ReturnType.Equals(typeof(void)) )
							{
								Type javaType = javaMethodInfo.ReturnType;
								ClrConverter.convertToJava( result, csMethodInfo.ReturnType, ref returnObj, javaType );
							}

								returned = new ReturnMessage( returnObj,
								javaArgs,
								javaArgs!=null?javaArgs.Length:0,
								null,
								methodMessage );
						}
						catch (TargetInvocationException e)
						{
							returned = new ReturnMessage( e.InnerException, methodMessage );
						}
					}
					return returned;
	        }
	        catch (Exception exc)
	        {
				_trace.println("Internal GenericStubProxy error: " + exc);
	            throw exc;
	        }
		}
	}
}
