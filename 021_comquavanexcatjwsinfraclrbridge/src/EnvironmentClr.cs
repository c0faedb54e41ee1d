/*
 * COM entry point that prepares the environment and keeps static state that other bridge classes
 * read. bind stores the stub factory that the static createStub uses, so bind has to run before
 * any GenericClrStub is built. setErrorInfo stores an error code, catalog and arguments, and
 * getErrorInfo returns them. createClrBean builds a Java object from a type name and wraps it in a
 * dynamic proxy backed by GenericClrBean. All of this state is static, so every instance shares
 * it.
 */
using System;

using System.Reflection;

using com.quavanex.catjsystem;	
using com.quavanex.catjsystem.catjsydynamicproxy;
using com.quavanex.catjwsinfra.catjwsicppdispatcher;
using Environment = com.quavanex.catjwsinfra.catjwsicppdispatcher.Environment;

namespace com.quavanex.catjwsinfra.clrbridge
{
	public class EnvironmentClr : IEnvironmentClr
	{
	    private static IStubFactoryCpp _factory;
	    
		static int _code;
		static String _catalog;
		static String[] _args;

	    private static CATTrace _trace = CATTrace.getTrace("CppDispatcher");

		public EnvironmentClr()
		{
		}
		
		public void setup(String clrVmOptions)
		{
			// Exceptions from either step are written to the console and swallowed, so a failed
			// setup never reaches the caller.
			try
			{
	            		Environment.setup();


				if ( _trace.isActivated() )
					_trace.println("EnvironmentClr.setup("+clrVmOptions+")");	

				CppEnvironment.setClrVmOptions( clrVmOptions );
			}catch(Exception e)
			{
				Console.WriteLine(e.ToString());
			}
				
		}

	    public void bind(IStubFactoryCpp factory)
            {
		   _factory = factory;
	    }	

    	/// <summary>
		/// Create proxy implementation
        /// </summary>
        /// <param name="javaBeanName"></param>
        /// <returns></returns>
		public ICATJWSComInterface createClrBean(String javaBeanName)
		{   
			// Clr bean has to be created from the server side implementation of classes

			ICATJWSComInterface comBean = null;

			if ( _trace.isActivated() )
				_trace.println("EnvironmentClr.createClrBean(" +javaBeanName+ ")");		

			Type javaType	= TypeLoader.LoadType(javaBeanName);
			Type csType		= ClrConverter.javaTypeToCsProxy(javaType);
			// Null is returned when either type lookup gives null. Otherwise the Java type needs a
			// public parameterless constructor.
			if(javaType != null && csType != null)
			{
				// Build Java side part
				ConstructorInfo javaConstructorInfo = javaType.GetConstructor(new Type[] {});
				Object javaObject = javaConstructorInfo.Invoke(new Object[] {});
				// Build dynamic object
				GenericClrBean proxy = new GenericClrBean( csType, javaObject );	
				// Bind CS part ot Java part
				comBean = (ICATJWSComInterface)Proxy.newProxyInstance(new Type[] { csType }, proxy );
			}

			return comBean;
		}


		public void setErrorInfo(int code, String catalog, String[] args )
		{
		    _code = code;
		    _catalog = catalog;
		    _args = args;
		}

		static public object createStub(String clsid, String stubName, String stubLibraryName)
		{
		    return _factory.createStub(clsid, stubName, stubLibraryName);
		}
		static public object[] getErrorInfo()
		{
        	// Example: after setErrorInfo(5, "cat", args) this returns {"5", "cat", args}. Before
        	// any call it returns "0" and two nulls.
        	object[]  output = new object[3];
		    output[0] = _code.ToString();
		    output[1] = _catalog;
		    output[2] = _args;
		    return output;
		}
	}
}
