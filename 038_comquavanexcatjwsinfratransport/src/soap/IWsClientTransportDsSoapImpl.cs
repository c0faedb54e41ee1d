/*
 * Sends one SOAP call over HTTP and turns the reply into a return value or a thrown exception.
 * invoke maps the Java method to its WSDL operation, puts a Call in a request envelope and a
 * Response in a response envelope, then hands a Sender and a Receiver to the HTTP connection.
 * Sender writes the request envelope with SoapBuilder, while Receiver parses the reply into the
 * response envelope it shares with invoke. After transport, invoke reads the first body entry: a
 * Fault has its exception rethrown, and a Response supplies the return value.
 */
namespace com.quavanex.catjwsinfra.transport.soap
{
/** @exclude This class is not intended for public use.
*/
public class IWsClientTransportDsSoapImpl : IWsClientTransport
{
	/**
	* Sends a request and receives a response.
	*/
	public virtual object invoke(InterfaceDescriptor descriptor, java.lang.reflect.Method javaMethod, object[] args, string serviceURL)
	{
		Envelope envelopeResponse = new Envelope();
		java.util.Map javaToWsdlMethodMap = null;
		com.quavanex.catjwsinfra.catjwsitools.model.IMethod wsdlMethod = null;
		
		try {
			javaToWsdlMethodMap = Utilities.getJavaToWsdlMethodMap(descriptor);
			wsdlMethod = (com.quavanex.catjwsinfra.catjwsitools.model.IMethod)javaToWsdlMethodMap.get(javaMethod);
			
			Envelope envelopeRequest = new Envelope();
			envelopeRequest.getBody().getEntries().add(new Call(wsdlMethod, args));
			
			// The Response is added before transport, so the parser that gets this envelope starts
			// with the WSDL method, the Java method and the arguments; the result is read from
			// entry 0 afterwards.
			envelopeResponse.getBody().getEntries().add(new Response(wsdlMethod, javaMethod, args, null));
			
			java.util.Hashtable headers = new java.util.Hashtable();
			// The SOAPAction value is wrapped in double quotes, so a soap action of urn:getItem is
			// sent as "urn:getItem" with the quotes included.
			headers.put("SOAPAction", new java.lang.StringBuffer().append("\"").append(wsdlMethod.getSoapAction()).append("\"").ToString());
			headers.put("Content-Type", "text/xml;charset=utf-8");
			
			Sender sender = new IWsClientTransportDsSoapImpl.Sender(envelopeRequest);
			Receiver receiver = new IWsClientTransportDsSoapImpl.Receiver(envelopeResponse, descriptor);
			
			com.quavanex.catjsystem.catjsyhttp.HttpConnection conn = new com.quavanex.catjsystem.catjsyhttp.HttpConnection();
			conn.transport(serviceURL, headers, sender, receiver);
		}
		catch (System.Exception throwable) {
			// Any failure in method mapping, envelope building or transport reaches the caller as
			// a CATServiceException.
			throw new CATServiceException(com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(throwable));
		}
		
		// Runs only when transport returned normally; entry 0 exists at least because of the
		// Response added before transport.
		object bodyEntryResponse = envelopeResponse.getBody().getEntries().get(0);
		
		if ((bodyEntryResponse is Fault))
		{
			Fault fault = (Fault)bodyEntryResponse;
			// A Fault carries the server-side exception, which is thrown to the caller unchanged.
			throw fault.getException();
		}
		else
		{
			Response rep = (Response)bodyEntryResponse;
			return rep.getReturnParam();
		}
	}

/**********************************************************************
    Inner sub-class declarations.
*/

	private class Sender : com.quavanex.catjsystem.catjsyhttp.ISerializable
	{
		private Envelope _request;

		public Sender(Envelope iRequest)
		{
			_request = iRequest;
		}

		/** @exclude This member is not intended for public use. */
		public virtual void serialize(java.io.OutputStream stream)
		{
			SoapBuilder builder = new SoapBuilder();
			builder.serialize(_request, stream);
		}
	}

	private class Receiver : com.quavanex.catjsystem.catjsyhttp.IDeserializable
	{
		private Envelope _response;
		private InterfaceDescriptor _descriptor;

		public Receiver(Envelope iResponse, InterfaceDescriptor iDescriptor)
		{
			_response = iResponse;
			_descriptor = iDescriptor;
		}

		/** @exclude This member is not intended for public use. */
		public virtual void deserialize(java.io.InputStream stream)
		{
			ParserEngine par = new ParserEngine(_response, _descriptor);
			bool validate = false;
			bool namespaceAware = true;

			try {
				// Reply bytes are decoded as UTF-8 and parsed without validation but with
				// namespaces, filling _response.
				com.quavanex.catjsystem.catjsyxmlparser.XmlParserStuff.extract(par, new java.io.InputStreamReader(stream, "UTF8"), validate, namespaceAware);
			}
			catch (System.Exception throwable) {
				// Parse failures leave this method as a TransportException with an empty message.
				throw new com.quavanex.catjsystem.catjsyhttp.TransportException("", com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(throwable));
			}
		}
	}
}
}
