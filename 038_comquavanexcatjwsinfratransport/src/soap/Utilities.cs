using com.quavanex.catjwsinfra.catjwsitools.model;
using java.util;

namespace com.quavanex.catjwsinfra.transport.soap
{
	/// <summary>
	///	A simple class that centralizes code used by both client and server in order to generate
	///	the mapping between the objets that represent the interface in WSDL and the "Java" ones.
	/// </summary>
	public class Utilities
	{
		#region ---- Data Model

		private static Map _javaToWsdlMethodMap = new HashMap();
		private static Map _wsdlToJavaMethodMap = new HashMap();
		#endregion

		#region ---- Public and protected members

		/// <summary>
		///	Returns the mapping between the objets that represent the interface in WSDL and the "Java" ones.
		///	@param descriptor The descriptor of the interface.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		public static Map getJavaToWsdlMethodMap(InterfaceDescriptor descriptor)
		{
			// Results are cached per descriptor for the life of the process in a static map; the
			// method is synchronized.
			Map jmap = (Map) _javaToWsdlMethodMap.get(descriptor);

			if (jmap == null)
			{
				IInterface wsdlInterface = descriptor.getInterface();

				jmap = new HashMap();
				// The map is cached only after it has been filled.

				// create a method map
				Map nameMap = new HashMap();

				java.util.List methodList = wsdlInterface.getMethods();
				for (int i = 0, sz = methodList.size(); i < sz; i++)						
				{
					IMethod method = (IMethod) methodList.get(i);					
					// Methods are keyed by local name only, so overloaded WSDL operations
					// overwrite each other and the last one wins.
					nameMap.put(method.getName().getLocalPart(), method);
				}

				java.lang.reflect.Method[] methodArr = descriptor.getJavaClass().getMethods();

				for (int i = 0; i < methodArr.Length; i++)
				{
					// find a method with the same name in the WSDL
					IMethod method = (IMethod) nameMap.get(methodArr[i].getName());

					if (method == null)
						throw new com.quavanex.catjwsinfra.ConfigurationException("Method " + methodArr[i] + " is not described in WSDL");

					java.util.List parameters = method.getParameters();

					// Only the parameter count is checked, not the parameter types.
					if (parameters.size() != methodArr[i].getParameterTypes().Length)
						throw new com.quavanex.catjwsinfra.ConfigurationException("Method " + methodArr[i] + " does not match WSDL description");


					jmap.put(methodArr[i], method);
				}

				_javaToWsdlMethodMap.put(descriptor, jmap);
			}

			return jmap;
		}

		/// <summary>
		///	Returns the mapping between the objets that represent the interface in WSDL and the "Java" ones.
		///	@param descriptor The descriptor of the interface.
		/// </summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		public static Map getWsdlToJavaMethodMap(InterfaceDescriptor descriptor)
		{
			// Same build as the other mapping but inverted; two Java overloads with the same name
			// map to one WSDL method, and the last one visited wins.
			Map jmap = (Map) _wsdlToJavaMethodMap.get(descriptor);

			if (jmap == null)
			{
				IInterface wsdlInterface = descriptor.getInterface();

				jmap = new HashMap();

				// create a method map
				Map nameMap = new HashMap();

				java.util.List methodList = wsdlInterface.getMethods();
				for (int i = 0, sz = methodList.size(); i < sz; i++)						
				{
					IMethod method = (IMethod) methodList.get(i);					
					nameMap.put(method.getName().getLocalPart(), method);
				}

				java.lang.reflect.Method[] methodArr = descriptor.getJavaClass().getMethods();

				for (int i = 0; i < methodArr.Length; i++)
				{
					// find a method with the same name in the WSDL
					IMethod method = (IMethod) nameMap.get(methodArr[i].getName());

					if (method == null)
						throw new com.quavanex.catjwsinfra.ConfigurationException("Method " + methodArr[i] + " is not described in WSDL");

					java.util.List parameters = method.getParameters();

					if (parameters.size() != methodArr[i].getParameterTypes().Length)
						throw new com.quavanex.catjwsinfra.ConfigurationException("Method " + methodArr[i] + " does not match WSDL description");


					jmap.put(method, methodArr[i]);
				}

				_wsdlToJavaMethodMap.put(descriptor, jmap);
			}

			return jmap;
		}
		#endregion
	}
}
