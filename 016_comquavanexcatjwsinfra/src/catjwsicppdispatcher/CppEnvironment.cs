// ==============================================================================================================
// Description:		Default contract between the infrastructure and the configuration
//					Manages the environment according to Cpp needs
// ==============================================================================================================

namespace com.quavanex.catjwsinfra.catjwsicppdispatcher
{

	using CATSession = com.quavanex.catjsystem.CATSession;
	using CATTrace = com.quavanex.catjsystem.CATTrace;

	// ==============================================================================================================
	// Public Interface
	// ==============================================================================================================
	public abstract class CppEnvironment
	{

		// Local variables
		// ===============
		private static CATTrace _trace = CATTrace.getTrace(typeof(CppEnvironment));
		private static CppEnvironment _instance = null;



		/// <summary>
		/// The environment of the host process: the CLR bridge's CppEnvironmentClr, found by name
		/// because the bridge assembly builds on this one. Null when the bridge is not loaded.
		/// </summary>
		public static CppEnvironment getInstance()
		{
			if (_instance == null)
			{
				try
				{
					_instance = (CppEnvironment)global::java.lang.Class.forName("com.quavanex.catjwsinfra.clrbridge.CppEnvironmentClr").newInstance();
				}
				catch (global::System.Exception e)
				{
					if (_trace.isActivated())
						_trace.printStackTrace(global::com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));
				}
			}
			return _instance;
		}		// Has to be called to initialize the environment
		public abstract void setup();

		public static void setClrVmOptions(string clrVmOptions)
		{
			// An empty string leaves the system properties untouched; a null string throws here.
			if (clrVmOptions.Length > 0)
			{
				global::java.util.Properties systemProps = global::java.lang.System.getProperties();

				// iClrVmOptions string format:
				// Name1=Value1#Name2=Value2#...#NameN=ValueN
				// Notes: 
				//   If ValueX is not specified, an empty value is assumed
				//   Special caracters are not supported in Name or Value such as: =, #
				global::java.util.StringTokenizer tokenizer = new global::java.util.StringTokenizer(clrVmOptions, "#");

				while (tokenizer.hasMoreTokens())
				{
					// Each token split on '#' is split again on '='; for "a=1#b" the result is a=1
					// and b="".
					global::java.util.StringTokenizer tokenizer2 = new global::java.util.StringTokenizer( tokenizer.nextToken(), "=" );
					
					// Only the text before the first '=' becomes the name, and only the next piece
					// becomes the value, so anything after a second '=' is lost.
					string name = tokenizer2.nextToken();
					
					string value;
					if (tokenizer2.hasMoreTokens())
						value = tokenizer2.nextToken();
					else
						value = "";

					// A name that appears again overwrites the earlier value, so the last one
					// wins.
					systemProps.put( name, value );
				}

				global::java.lang.System.setProperties( systemProps );
			}
		}

	} // of CppEnvironment


	/// <summary>
	/// Contract that a native bridge implements to create a service instance and to run one request
	/// against it over the server transport.
	/// </summary>
	public abstract class CppServerBridge
	{
		// Local variables
		// ===============
		private static CATTrace _trace = CATTrace.getTrace(typeof(CppServerBridge));
		private static CppServerBridge _instance = null;

		/// <summary> The bridge of the host process (the CLR bridge's CppServerBridgeClr, found by name); null without it. </summary>
		public static CppServerBridge getInstance()
		{
			if (_instance == null)
			{
				try
				{
					_instance = (CppServerBridge)global::java.lang.Class.forName("com.quavanex.catjwsinfra.clrbridge.CppServerBridgeClr").newInstance();
				}
				catch (global::System.Exception e)
				{
					if (_trace.isActivated())
						_trace.printStackTrace(global::com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));
				}
			}
			return _instance;
		}

		public abstract object instantiateService(ServiceDescriptor descriptor);

		[global::com.ms.vjsharp.cor.JavaThrownExceptions(@"1;java/io/IOException;")]
		public abstract void invokeService(global::com.quavanex.catjwsinfra.IWsServerTransport transport, global::com.quavanex.catjwsinfra.IWsRequest request, global::com.quavanex.catjwsinfra.ServiceDescriptor descriptor, object service);
	} // of CppServerBridge
	// ==============================================================================================================

} // of catjwsicppdispatcher
