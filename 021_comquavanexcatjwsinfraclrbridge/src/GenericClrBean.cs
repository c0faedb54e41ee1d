/*
 * Exposes a Java bean object through a C# interface by acting as the invocation handler of a
 * dynamic proxy. Only property accessors are routed: getters named get... with no parameters and a
 * non-void return, and setters named set... with one parameter and a void return. Accessor tables
 * are built by reflection once per Java type and once per C# type and cached in static hashtables,
 * so all beans of a type share them. The static Convert and Build methods move beans across the
 * boundary. They unwrap a proxy to its Java target or wrap a Java object in a new or reused proxy,
 * either directly or through holders with getValue and setValue.
 */
using System;
using System.Reflection;

using com.quavanex.catjsystem;

using com.quavanex.catjwsinfra.catjwsicppdispatcher;
using com.quavanex.catjwsinfra.clrbridge;

using com.quavanex.catjsystem.catjsydynamicproxy;

namespace com.quavanex.catjwsinfra.clrbridge
{
    public class GenericClrBean : InvocationHandler
    {
        private static CATTrace _trace = CATTrace.getTrace("CppDispatcher");

        private Type _comType;
        private Type _javaType;

        /// <summary>
        /// BuildFromJavaType rebinds this field, pointing an existing proxy at a new Java object.
        /// </summary>
        public Object _target;

        private System.Collections.Hashtable _methodNameToJavaMethodInfo;
        private System.Collections.Hashtable _methodNameToCsMethodInfo;

	    private static System.Collections.Hashtable _javaTypeToJavaMethodTable;
	    private static System.Collections.Hashtable _comTypeToCsMethodTable;

	    static GenericClrBean()
	    {
	        _javaTypeToJavaMethodTable = new System.Collections.Hashtable();
	        _comTypeToCsMethodTable = new System.Collections.Hashtable();
	    }

	    /// <summary>
	    /// Returns the cached name-to-MethodInfo table for a Java type and builds it on the first
	    /// request. Example: getName() and setName(String) qualify, while getName(int) or a setName
	    /// that returns a value are skipped. Converters are created for every qualifying method,
	    /// including overloads whose name is already in the table.
	    /// </summary>
	    private static System.Collections.Hashtable getJavaMethodTable(Type javaType)
	    {
	        System.Collections.Hashtable methodTable = (System.Collections.Hashtable)_javaTypeToJavaMethodTable[javaType];
	        if (methodTable == null)
	        {
	            methodTable = new System.Collections.Hashtable();
	            System.Reflection.MethodInfo[] methods = javaType.GetMethods();
	            foreach(System.Reflection.MethodInfo method in methods)
	            {
	                if ( (method.Name.StartsWith("get") && (method.GetParameters().Length == 0) && (!method.ReturnType.Equals(typeof(void)))) ||
	                     (method.Name.StartsWith("set") && (method.GetParameters().Length == 1) && (method.ReturnType.Equals(typeof(void)))) )
	                {
	                    // The table is keyed by name; of two matching overloads with the same name
	                    // only the first found is kept.
	                    if (!methodTable.ContainsKey(method.Name))
	                        methodTable.Add(method.Name, method);
	                    ClrConverter.createConvertersForMethod(method);
	                }
	            }
	            _javaTypeToJavaMethodTable.Add(javaType, methodTable);
	        }
	        return methodTable;
	    }
	    /// <summary>
	    /// Applies the same accessor filter to the methods of each interface that comType
	    /// implements, skipping ICATJWSComInterface. The resulting table is cached per comType.
	    /// </summary>
	    private static System.Collections.Hashtable getCsMethodTable(Type comType)
	    {
	        System.Collections.Hashtable methodTable = (System.Collections.Hashtable)_comTypeToCsMethodTable[comType];
	        if (methodTable == null)
	        {
	            methodTable = new System.Collections.Hashtable();
	            Type[] csInterfaces = comType.GetInterfaces();
	            foreach(Type csInterface in csInterfaces)
	            {
	                if (!csInterface.Equals(typeof(ICATJWSComInterface)))
	                {
	                    System.Reflection.MethodInfo[] methods = csInterface.GetMethods();
	                    foreach(System.Reflection.MethodInfo method in methods)
	                    {
	                        if ( (method.Name.StartsWith("get") && (method.GetParameters().Length == 0) && (!method.ReturnType.Equals(typeof(void)))) ||
	                            (method.Name.StartsWith("set") && (method.GetParameters().Length == 1) && (method.ReturnType.Equals(typeof(void)))) )
	                        {
	                            if (!methodTable.ContainsKey(method.Name))
	                                methodTable.Add(method.Name, method);
	                            if ( _trace.isActivated() )
	                                _trace.println("Registering C# method: " + method);
	                        }
	                    }
	                }
	            }
	            _comTypeToCsMethodTable.Add(comType, methodTable);                
	        }
	        return methodTable;
	    }

        public GenericClrBean(Type comType, Object target )
        {
            _comType = comType;
	    // The Java type comes from the target's runtime type, so target must not be null.
	    _javaType = target.GetType();
	    if ( _trace.isActivated() )
	        _trace.println("GenericClrBean(" + _comType + ", " + _javaType + ")");	
            _target = target; 

            _methodNameToJavaMethodInfo = getJavaMethodTable(_javaType);
            _methodNameToCsMethodInfo   = getCsMethodTable(_comType);
        }

	    /// <summary>
	    /// Every method call on the proxy interface arrives here. "equals" is handled locally. Any
	    /// other name is looked up in both accessor tables, so it has to be an accessor present on
	    /// both the Java type and the C# interface.
	    /// </summary>
	    public object invoke(Object proxy, System.Reflection.MethodInfo method, Object[] args)
	    {
		if ( _trace.isActivated() )
			_trace.println("GenericClrBean.Invoke(" + method.Name + ")");		

	        object returned=null;

	        //
	        // Special case: "equals"
	        //
	        if (method.Name.Equals("equals"))
	        {
	            bool result=false;
	            // Equality compares the wrapped Java targets with Equals. The argument must itself
	            // be a proxy whose handler is a GenericClrBean, and a null argument gives false.
	            if (args[0] != null)
	            {
	                GenericClrBean other = (GenericClrBean)Proxy.getInvocationHandler(args[0]);
	                result = _target.Equals(other._target);
	            }
	            returned = result;
	        }
	        else
	        {
	            //
	            // Normal Methods here
	            //
	            Object[] javaArgs = new Object[args.Length];
	            System.Reflection.MethodInfo javaMethodInfo = (System.Reflection.MethodInfo)_methodNameToJavaMethodInfo[method.Name];
	            System.Reflection.MethodInfo csMethodInfo = (System.Reflection.MethodInfo)_methodNameToCsMethodInfo[method.Name];
	            System.Reflection.ParameterInfo[] javaParameters = javaMethodInfo.GetParameters();
	            System.Reflection.ParameterInfo[] csParameters = csMethodInfo.GetParameters();
	            // Only a setter's single argument is converted. For a getter args is empty, so the
	            // Java method gets an empty array.
	            if (method.Name.StartsWith("set"))
	            {
	                // Set arguments
	                System.Type javaType = javaParameters[0].ParameterType;
	                System.Type clrType  = csParameters[0].ParameterType;
	                ClrConverter.convertToJava(args[0], clrType, ref javaArgs[0], javaType);
	            }
	            Object result = javaMethodInfo.Invoke(_target, javaArgs);
	            // Return value, if any.
	            if (!javaMethodInfo.ReturnType.Equals(typeof(void)))
	            {
	                System.Type javaType = javaMethodInfo.ReturnType;
	                System.Type clrType = csMethodInfo.ReturnType;
	                // The Java result is converted to the return type declared on the C#
	                // interface. For setters returned stays null.
	                ClrConverter.buildFromJava(result, javaType, ref returned, clrType);
	            }
	        }

	        return returned;
	    }

	    /// <summary>
	    /// Unwraps a proxy made by this class to its Java object. Null maps to null.
	    /// </summary>
	    public static void ConvertToJavaType(Object iClrBean, ref Object oJavaBean)
	    {
		if(iClrBean == null)
		{
			oJavaBean = null;
		}
		else
		{
	        		GenericClrBean o = (GenericClrBean)Proxy.getInvocationHandler(iClrBean);

		    		oJavaBean = o._target;
		    	}

		    return ;
	    }
	    
	    public static void BuildFromJavaType(Object iJavaBean, ref Object oClrBean)
	    {
		if(iJavaBean == null)
		{
		    	oClrBean = null;
		}
		else
		{
			// A null output gets a fresh proxy whose interface comes from
			// ClrConverter.javaTypeToCsProxy for the bean's runtime type. A non-null output proxy
			// is kept and only retargeted below, so the caller's C# object stays the same.
			if(oClrBean == null)
			{
				Type javaType = iJavaBean.GetType();
		
				Type csType = ClrConverter.javaTypeToCsProxy(javaType);
					
				GenericClrBean proxy = new GenericClrBean( csType, iJavaBean );	
					
				oClrBean = Proxy.newProxyInstance( new Type[] { csType }, proxy );
			}
			
				
            			GenericClrBean iProxy = (GenericClrBean)Proxy.getInvocationHandler(oClrBean);
			iProxy._target=iJavaBean;
		}

		    return ;
	    }
	    
	    public static void ConvertToJavaHolder(Object iClrBean, ref Object oJavaBeanHolder)
	    {
		// The holder must be non-null and expose a public setValue. A null bean stores null in it.
		MethodInfo setValueMethodInfo = oJavaBeanHolder.GetType().GetMethod("setValue");
		Object value=null;
		
		if(iClrBean != null)
		{
            		GenericClrBean o = (GenericClrBean)Proxy.getInvocationHandler(iClrBean);
			value=o._target;
		}
		
		setValueMethodInfo.Invoke(oJavaBeanHolder, new Object[] {value});
		return ;
	    }
	    
	    public static void BuildFromJavaHolder(Object iJavaBeanHolder, ref Object oClrBean)
	    {
		if(iJavaBeanHolder == null)
		{
		    oClrBean=null;
		}
		else
		{
		    // Reads the holder's getValue and then follows BuildFromJavaType, including its reuse
		    // of an existing output proxy.
		    MethodInfo getMethodInfo = iJavaBeanHolder.GetType().GetMethod("getValue");
		    Object result=getMethodInfo.Invoke(iJavaBeanHolder, new Object[] {});
		    BuildFromJavaType(result, ref oClrBean);
		}
		
		return;
	    }
	    
    }
}
