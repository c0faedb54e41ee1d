/*
 * Forwards calls made on a C# interface to a Java object, acting as the invocation handler of a
 * dynamic proxy. The constructor indexes by name the Java type's public methods and the methods of
 * the C# interfaces. invoke matches a call to both methods by that name and converts the arguments
 * from C# to Java by position. It then calls the Java method, copies argument values back into the
 * caller's array and converts the return value. getComIID is answered locally from the COM type's
 * GUID.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;

using com.quavanex.catjsystem;
using com.quavanex.catjwsinfra.catjwsicppdispatcher;
using com.quavanex.catjwsinfra.clrbridge;

using com.quavanex.catjsystem.catjsydynamicproxy;

namespace com.quavanex.catjwsinfra.clrbridge
{
	public class GenericClrProxy : InvocationHandler
	{
	    private static CATTrace _trace = CATTrace.getTrace("CppDispatcher");

	    private Type _comType;
	    private Type _javaType;

	    private Object _target;

	    private System.Collections.Hashtable _methodNameToJavaMethodInfo;
	    private System.Collections.Hashtable _methodNameToCsMethodInfo;

		public GenericClrProxy( Type comType, Type javaType, Object target )
		{
			_comType = comType;
			_javaType = javaType;
			if ( _trace.isActivated() )
				_trace.println("GenericClrProxy(" +_comType+ ", "+_javaType+")");		

			_target = target;


		    // Every public Java method is indexed by name; for an overloaded name only the first
		    // method found is kept.
		    _methodNameToJavaMethodInfo = new System.Collections.Hashtable();
		    // Converters are created for every Java method, including overloads that are shadowed
		    // in the table.
		    System.Reflection.MethodInfo[] javaMethodInfos = _javaType.GetMethods();
		    foreach(System.Reflection.MethodInfo javaMethodInfo in javaMethodInfos)
		    {
		        if (!_methodNameToJavaMethodInfo.ContainsKey(javaMethodInfo.Name))
		            _methodNameToJavaMethodInfo.Add(javaMethodInfo.Name, javaMethodInfo);
		        ClrConverter.createConvertersForMethod(javaMethodInfo);
		    }

		    _methodNameToCsMethodInfo = new System.Collections.Hashtable();
		    // C# methods come from the interfaces comType implements, except ICATJWSComInterface,
		    // whose getComIID is handled in invoke.
		    Type[] csInterfaces = comType.GetInterfaces();
		    foreach(Type csInterface in csInterfaces)
		    {
		        if (!csInterface.Equals(typeof(ICATJWSComInterface)))
		        {
		            System.Reflection.MethodInfo[] methodInfos = csInterface.GetMethods();
		            foreach(System.Reflection.MethodInfo methodInfo in methodInfos)
		            {
		                if ( _trace.isActivated() )
		                    _trace.println("Registering method: " + methodInfo);
		                if (!_methodNameToCsMethodInfo.ContainsKey(methodInfo.Name))
		                    _methodNameToCsMethodInfo.Add(methodInfo.Name, methodInfo);
		            }
		        }
		    }
		}

	    public object invoke(Object proxy, System.Reflection.MethodInfo method, Object[] args)
	    {
			// Answered without the Java object, using the GuidAttribute value of _comType, which
			// must carry one.
			if (method.Name.Equals("getComIID"))
        		{
        			GuidAttribute guid = ClrConverter.GetGuidAttribute( _comType );
				if ( _trace.isActivated() )
					_trace.println("GenericClrProxy.getComIID() = " + guid.Value);		
			    	return guid.Value;
        		}


			if ( _trace.isActivated() )
				_trace.println("GenericClrProxy.Invoke(" + method.Name + ")");		

		    // Commune with java
		    Object[] javaArgs = new Object[args.Length];

		    System.Reflection.MethodInfo javaMethodInfo = (System.Reflection.MethodInfo)_methodNameToJavaMethodInfo[method.Name];
		    System.Reflection.MethodInfo csMethodInfo = (System.Reflection.MethodInfo)_methodNameToCsMethodInfo[method.Name];
		    System.Reflection.ParameterInfo[] javaParameters = javaMethodInfo.GetParameters();
		    System.Reflection.ParameterInfo[] csParameters = csMethodInfo.GetParameters();
		    // Java and C# parameters are paired by index. Both methods found under this name
		    // therefore need at least args.Length parameters in matching order. Example: for a
		    // call with two arguments, javaArgs[0] and javaArgs[1] are built from args[0] and
		    // args[1] using each side's declared type.
		    for (int i=0; i < args.Length; ++i)
		    {
		        System.Type javaType = javaParameters[i].ParameterType;
		        System.Type csType = csParameters[i].ParameterType;
		        ClrConverter.convertToJava(args[i], csType, ref javaArgs[i], javaType);
		    }

		    // so, everything ok ?
		    try
		    {
		        // transfer data
		        Object returned = null;
		        Object result = javaMethodInfo.Invoke( _target, javaArgs );

		        // Back to the calling program
		        for (int i=0; i < args.Length; ++i)
		        {
		            System.Type javaType = javaParameters[i].ParameterType;
		            System.Type csType = csParameters[i].ParameterType;
		            ClrConverter.buildFromJava(javaArgs[i], javaType, ref args[i], csType);
		        }

		        // Return value, if any.
		        if (!javaMethodInfo.ReturnType.Equals(typeof(void)))
		        {
		            Type javaType = javaMethodInfo.ReturnType;
		            Type csType = csMethodInfo.ReturnType;
		            ClrConverter.buildFromJava( result, javaType, ref returned, csType );
		            return returned;
		        }
		        return null;
		    }
		    catch (TargetInvocationException e)
		    {
				_trace.println("Internal GenericClrProxy error: " + e.ToString());
		        throw e.InnerException;
		    }
		}
	}
}
