/*
 * Handles one incoming SOAP request: it parses the request stream into an envelope, calls the
 * matching Java method on the service by reflection, and writes a response envelope holding one
 * Response or Fault. When tracing is on, the request is buffered so it can be logged and then read
 * again, and the response is serialized once for the log before the real write. Parse failures
 * become Sender faults, and failures while finding or running the service become Receiver faults.
 * The two static reflection fields cache a lookup into a .NET bridge class across calls.
 */
namespace com.quavanex.catjwsinfra.transport.soap
{
/** @exclude This class is not intended for public use.
*/

public class IWsServerTransportDsSoapImpl : IWsServerTransport
{
	private static com.quavanex.catjsystem.CATTrace _trace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(IWsServerTransportDsSoapImpl));
	//Information specific to .NET execution
	private static java.lang.Class _environmentClr = null;
	/// <summary>
	/// Filled on the first invocation that ends with a null target exception, and reused after
	/// that.
	/// </summary>
	private static java.lang.reflect.Method _getErrorInfo = null;

	/**
	* Manages client request for SOAP transport.
	*/
	public virtual void invoke(IWsRequest requestStream, object service, ServiceDescriptor descriptor)
	{
		java.io.InputStream @in = requestStream.getInput();
		// Logging reads the whole input, so @in is replaced at the end with a new stream over the
		// same bytes; without that the parser would see an exhausted stream.
		if (_trace.isActivated())
		{
			java.io.ByteArrayOutputStream os = new java.io.ByteArrayOutputStream();
			int i = 0;
			int size = 1024;
			sbyte[] b = new sbyte[size];
			// read returns -1 at end of stream, and each chunk of up to 1024 bytes is copied into
			// os.
			while (i != -1)
			{
				i = @in.read(b);
				if (i != -1)
				{
					os.write(b, 0, i);
				}
			}
			
			_trace.println("============ Request ==============");
			
			sbyte[] outIn = os.toByteArray();
			string outInString = com.ms.vjsharp.lang.StringImpl.createString(outIn);
			java.io.StringWriter stringWriter = new java.io.StringWriter();
			com.quavanex.catjsystem.catjsyhttp.HttpSoapXmlFormatter formatter = new com.quavanex.catjsystem.catjsyhttp.HttpSoapXmlFormatter(stringWriter);
			formatter.write(outInString);
			_trace.println(stringWriter.ToString());
			
			_trace.println("===================================");
			@in = new java.io.ByteArrayInputStream(os.toByteArray());
		}
		
		Envelope requestEnvelope = new Envelope();
		Envelope responseEnvelope = new Envelope();
		object bodyEntry = null;
		try {
			InterfaceDescriptor idesc = descriptor.getInterfaceDescriptor();
			ParserEngine par = new ParserEngine(requestEnvelope, idesc);
			bool validate = false;
			bool namespaceAware = true;
			// A failure here skips the inner try and ends in the outer catch as a Sender fault.
			com.quavanex.catjsystem.catjsyxmlparser.XmlParserStuff.extract(par, new java.io.InputStreamReader(@in, "UTF8"), validate, namespaceAware);
			
			try {
				// Store the service in a local variable
				// if it is not already initialized from above layer
				object serviceInit = service;
				// A service passed in by the caller is used as is; only a null one is looked up by
				// descriptor id.
				if (serviceInit == null)
				{
					CATServiceManagerServer manager = (CATServiceManagerServer)CATServiceManager.getInstance();
					serviceInit = manager.findService(descriptor.getId(), false);
				}

				if (serviceInit == null)
				{
					throw new CATServiceException(CATErrorConstants.SERVICE_UNKNOWN);
				}
				
				// Exactly one body entry is accepted; zero or several entries give error code 101,
				// returned as a Receiver fault.
				if (requestEnvelope.getBody().getEntries().size() != 1)
				{
					// WS-I says: "Typically a Body block contains one Body element"
					throw new CATServiceException(101);
				}
				
				// If the parser stored anything other than a Call, the cast fails and the generic
				// catch below turns it into a Receiver fault.
				Call call = (Call)requestEnvelope.getBody().getEntries().get(0);
				
				java.util.Map wsdlToJavaMethodMap = Utilities.getWsdlToJavaMethodMap(descriptor.getInterfaceDescriptor());
				java.lang.reflect.Method javaMethod = (java.lang.reflect.Method)wsdlToJavaMethodMap.get(call.getMethod());
				
				try {
					object retVal = javaMethod.invoke(serviceInit, call.getParams());
					
					bodyEntry = new Response(call.getMethod(), javaMethod, call.getParams(), retVal);
				}
				catch (java.lang.reflect.InvocationTargetException e) {
					java.lang.Throwable serverException = e.getTargetException();
					// A null target exception is taken to mean the error was recorded on the .NET
					// side.
					if (null == serverException)
					{
						// No exception was thrown (includes Internal .NET error)
						// Associate an error in dotnet image
						try
						{
							if (null == _getErrorInfo)
							{
								_environmentClr = java.lang.Class.forName("com.quavanex.catjwsinfra.clrbridge.EnvironmentClr");
								_getErrorInfo = _environmentClr.getMethod("getErrorInfo", new java.lang.Class[0]);
							}
							
							// The result array is read as code text at 0, bundle at 1 and argument
							// strings at 2; for example {"42", "Msgs", {"a"}} gives
							// CATServiceException(42, {"a"}, "Msgs").
							object[] ArrayRes = (object[]) _getErrorInfo.invoke(_environmentClr, new object[0]);
							int code = java.lang.Integer.parseInt((string) ArrayRes[0]);
							string bundle = (string) ArrayRes[1];
							string[] list = (string[]) ArrayRes[2];
							serverException = new CATServiceException(code, list, bundle);
						}
						catch (System.Exception ex)
						{
							// If the bridge class, its method or its result can't be used, a
							// CATServiceException with no details is used instead.
							serverException = new CATServiceException();
						}
					}
					// Thrown inside the outer try, so the catches below turn it into a Receiver
					// fault, wrapping it first unless it is already a CATServiceException.
					throw serverException;
				}
			}
			catch (CATServiceException cse) {
				bodyEntry = new Fault(cse, Constants.ELEM_FAULT_CODE_RECEIVER);
			}
			catch (System.Exception e) {
				bodyEntry = new Fault(new CATServiceException(com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e)), Constants.ELEM_FAULT_CODE_RECEIVER);
			}
		}
		catch (System.Exception e) {
			java.lang.Throwable cause = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e);
			cause.printStackTrace();
			bodyEntry = new Fault(new CATServiceException(cause), Constants.ELEM_FAULT_CODE_SENDER);
		}
		
		// The response body always holds exactly one entry: the Response, or the Fault from one of
		// the catch blocks.
		responseEnvelope.getBody().getEntries().add(bodyEntry);
		
		if ((bodyEntry is Fault))
		{
			// A fault sets HTTP status 500 before any body is written.
			requestStream.sendError(500);
		}
		
		try {
			SoapBuilder builder = new SoapBuilder();
			if (_trace.isActivated())
			{
				java.io.ByteArrayOutputStream os = new java.io.ByteArrayOutputStream();
				builder.serialize(responseEnvelope, os);
				
				_trace.println("========= Response ================");
				
				sbyte[] outIn = os.toByteArray();
				string outInString = com.ms.vjsharp.lang.StringImpl.createString(outIn);
				java.io.StringWriter stringWriter = new java.io.StringWriter();
				com.quavanex.catjsystem.catjsyhttp.HttpSoapXmlFormatter formatter = new com.quavanex.catjsystem.catjsyhttp.HttpSoapXmlFormatter(stringWriter);
				formatter.write(outInString);
				_trace.println(stringWriter.ToString());
				
				_trace.println("===================================");
				// The real write below uses a new builder rather than the one already used for the
				// trace copy.
				builder = new SoapBuilder();
			}
			
			requestStream.setContentType(com.quavanex.catjwsinfra.transport.soap.Constants.HEADERVAL_CONTENT_TYPE_UTF8);
			// Normal responses with no content length set are streamed directly; faults, or
			// responses that already have a length, are buffered so Content-Length is set to the
			// exact byte count first.
			if ((!(bodyEntry is Fault)) && (requestStream.getContentLength() == -1))
			{
				// No content length header was set (use chunked mode)
				// This is the default (on entry) behavior for normal execution
				java.io.OutputStream @out = requestStream.getOutput();
				builder.serialize(responseEnvelope, @out);
				@out.flush();
			}
			else
			{
				// Write to a local byte array output stream to get the answer
				java.io.ByteArrayOutputStream os = new java.io.ByteArrayOutputStream();
				builder.serialize(responseEnvelope, os);
				sbyte[] content = os.toByteArray();
				requestStream.setContentLength(content.Length);
				requestStream.getOutput().write(content);
				requestStream.getOutput().flush();
			}
		}
		catch (com.quavanex.catjsystem.catjsyhttp.TransportException te) {
			// An IOException cause is rethrown unwrapped; any other transport failure becomes a
			// generic IOException.
			if (te.getCause() is java.io.IOException)
			{
				throw (java.io.IOException)te.getCause();
			}
			throw new java.io.IOException("Internal error in response serialization");
		}
	}
}
}
