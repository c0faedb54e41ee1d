using System;
using System.Runtime.InteropServices;
using com.quavanex.catjsystem;
using com.quavanex.catjwsinfra.catjwsicppdispatcher;


namespace com.quavanex.catjwsinfra.clrbridge
{
	public class CppServerBridgeClr : CppServerBridge
	{
		private static CATTrace _trace = CATTrace.getTrace("CppDispatcher");
		
		/// <summary>
		/// Constructor
		/// </summary>
		public CppServerBridgeClr()
		{
		}

		[DllImport("CATJWSApiCppCom.dll", EntryPoint="LockMainThread")]
		public static extern void LockMainThread();

 		[DllImport("CATJWSApiCppCom.dll", EntryPoint="UnlockMainThread")]
 		public static extern void UnlockMainThread();

		
		#region CppServerBridge Methods

		/// <summary>
		/// <For> IService responsability delegation.
		/// Basicaly it returns a "spzCATIXXX" service.
		/// The service will call back the "CATIXXX" methods using
		/// an underluing C++ service "spzCATIXXXCom". </For> 
		/// </summary>
		/// <param name="descriptor">service descriptor</param>
		/// <returns>service object or NULL if not found</returns>
		public override Object instantiateService(ServiceDescriptor descriptor )
		{
			Object returned = null;
			String service = descriptor.getImplementation();			

			if ( _trace.isActivated() )
				_trace.println("CppServerBridgeClr.instantiateService(" +service+ ")");		

			InterfaceDescriptor iDescriptor = descriptor.getInterfaceDescriptor();
			String cppInterface = iDescriptor.getCppInterface();
			// The C++ interface name is expected as exactly two parts, for example "A/B", which
			// become stub "AComStub" and library "BCom".
			char[] separator = {'/'};
			String[] interfaceAsArray = cppInterface.Split( separator );

			// Load java interface with reflection
			Type javaType = TypeLoader.LoadType(iDescriptor.getJavaInterface());
			Type csType	=	ClrConverter.javaInterfaceToCsInterface(javaType);
			// When the Java or C# type is not found, or the name has no single '/', the method
			// returns null and no stub is built.
			if(javaType != null && csType != null && interfaceAsArray.Length == 2)
			{
				returned = 
					new GenericClrStub( 
												javaType,
												csType,									
												service,
												interfaceAsArray[0]+"ComStub",
												interfaceAsArray[1]+"Com").GetTransparentProxy();
			}
			return returned;
		}

		/// <summary>
		/// <For> Transports the request to the destination service. </For> 
		/// </summary>
		/// <param name="transport">source trransport delegatee</param>
		/// <param name="request">original request</param>
		/// <param name="descriptor">destination service descriptor</param>
		/// <param name="service">destination service object</param>
		public override void invokeService(	IWsServerTransport transport,
											   		IWsRequest request,
													ServiceDescriptor descriptor,
													Object service )
		{
			// The main-thread lock is taken before the transport call and released when the
			// call returns or throws.
			LockMainThread();
			try
			{
				_trace.println("Before");
			    transport.invoke( request , service , descriptor );
				_trace.println("After");

			}
			catch (Exception e )
			{
				// The exception is traced and then rethrown, so the caller still sees the failure.
				_trace.println("Internal GenericClrStub error: " + e.ToString());
			    throw e;
			}
			finally
			{
            // This unlock runs after every invoke, whether it returns or throws.
            UnlockMainThread();
			}
		}
		#endregion
	}
}
