using com.quavanex.catjsystem;
using com.quavanex.catjsystem.binarystream;
using com.quavanex.catjsystem.catjsyhttp;
using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.transport.soap;

namespace com.quavanex.catjwsinfra.transport.bin
{
	/// <summary>
	/// Server side of the binary transport.
	/// </summary>
	public class IWsServerTransportDsBinImpl:IWsServerTransport
	{
		private static CATTrace _trace = CATTrace.getTrace(typeof(IWsServerTransportDsBinImpl));

		/// <summary>
		/// Held statically, so it is shared by all instances.
		/// </summary>
		private static java.lang.Class _environmentClr = null;

		private static java.lang.reflect.Method _getErrorInfo;

		/// <summary>
		/// Reads a binary call, runs it on the service (the pooled instance of the descriptor when
		/// none is given) and writes the binary response; an error of the service, or the error
		/// info a CLR stub left with the bridge's EnvironmentClr, is answered as a CATServiceException.
		/// </summary>
		public virtual void invoke(IWsRequest request, object service, ServiceDescriptor descriptor)
		{
			BinaryEngine engine = new BinaryEngine();
			engine.setInterfaceDescriptor(descriptor.getInterfaceDescriptor());
			engine.deserialize(request.getInput());
			try
			{
				if (service == null)
					service = ((CATServiceManagerServer)CATServiceManager.getInstance()).findService(descriptor.getId(), false);
				if (service == null)
					throw new CATServiceException(CATErrorConstants.SERVICE_UNKNOWN);
				engine.setReturnValue(engine.getJavaMethod().invoke(service, engine.getParams()));
			}
			catch (java.lang.reflect.InvocationTargetException e)
			{
				java.lang.Throwable target = e.getTargetException();
				if (target == null)
				{
					try
					{
						if (_getErrorInfo == null)
						{
							_environmentClr = java.lang.Class.forName("com.quavanex.catjwsinfra.clrbridge.EnvironmentClr");
							_getErrorInfo = _environmentClr.getMethod("getErrorInfo", new java.lang.Class[0]);
						}
						object[] info = (object[])_getErrorInfo.invoke(_environmentClr, new object[0]);
						target = new CATServiceException(java.lang.Integer.parseInt((string)info[0]), (string[])info[2], (string)info[1]);
					}
					catch (System.Exception)
					{
						target = new CATServiceException();
					}
				}
				engine.setReturnValue(target is CATServiceException ? target : new CATServiceException(target));
			}
			catch (CATServiceException e)
			{
				engine.setReturnValue(e);
			}
			engine.setResponse(true);
			request.setContentType(Constants.HEADERVAL_CONTENT_BINARY);
			engine.serialize(request.getOutput());
			if (_trace.isActivated())
				_trace.println("IWsServerTransportDsBinImpl.invoke " + engine.getJavaMethod().getName());
		}

	}
}
