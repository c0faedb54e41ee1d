/*
 * Serves one request read from a socket: a '!'-separated header line gives the content type,
 * request URI and service id, and the service for that id is found or created and run with a
 * request wrapper over chunked streams. The nested request class writes status and output content
 * type back into the engine's fields, and writes the response header line on the raw socket stream
 * the first time output is asked for. setSocket must run before processRequest. After the service
 * runs, the chunked output is ended and the rest of the chunked input is read and dropped.
 */
using System;
using com.quavanex.catjsystem;
namespace com.quavanex.catjwsinfra.catjwsicppdispatcher
{
	public class CppSoapEngine
	{
		private static com.quavanex.catjsystem.CATTrace _trace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(CppSoapEngine));
		/// <summary>
		/// Service objects keyed by service id; a service is stored on its first successful
		/// instantiation and reused by later requests on this engine.
		/// </summary>
		private java.util.Map _instances;
		public java.io.InputStream _in;
		public java.io.OutputStream _out;
		private System.String _inContentType;
		public System.String _requestURI;
		public com.quavanex.catjwsinfra.ServiceDescriptor _descriptor;
		private System.String _outContentType;
		/// <summary>
		/// Reset to 200 for each request, set to 400 when no service exists, or changed by the
		/// service through sendError; it is the first field of the response header.
		/// </summary>
		public int _status;
		private com.quavanex.catjwsinfra.IWsServerTransport _dsTransport;
		private com.quavanex.catjwsinfra.IWsServerTransport _caaTransport;
		private static com.quavanex.catjwsinfra.catjwsicppdispatcher.CppServerBridge _bridge = com.quavanex.catjwsinfra.catjwsicppdispatcher.CppServerBridge.getInstance();
		/// <summary>
		/// Static, so it is shared by every engine; pending messages go into the next response
		/// header written by any engine, newest first.
		/// </summary>
		private static java.util.Stack _messages = new java.util.Stack();
		public virtual void  setSocket(java.net.Socket socket)
		{
			_in = socket.getInputStream();
			_out = socket.getOutputStream();
		}
		
		/// <summary>
		/// Queues text to be appended as an extra '!'-separated field of the next response header.
		/// </summary>
		public static void  pushMessage(System.String iMessage)
		{
			_messages.push(iMessage);
		}
		
		/// <summary> Reads a request header line from the socket, dispatches the
		/// request to the matching service and writes the response.
		/// </summary>
		public virtual void  processRequest()
		{
			if (_trace.isActivated())
				_trace.println("-> CppSoapEngine.processRequest()");
			
			// The header line is read a byte at a time from the raw stream, before the chunked
			// wrappers exist, because it is not chunked. Each byte becomes one char, the '\n' is
			// dropped, and end of stream also ends the line.
			java.lang.StringBuffer headerBuffer = new java.lang.StringBuffer();
			int c;
			while ((c = _in.read()) != - 1)
			{
				if (c == '\n')
					break;
				headerBuffer.append((char) c);
			}
			System.String headerLine = headerBuffer.ToString();
			
			CATChunkedInputStream chunkedInput = new CATChunkedInputStream(_in);
			CATChunkedOutputStream chunkedOutput = new CATChunkedOutputStream(_out);
			
			// Example: "text/xml!/svc/a!42" gives content type "text/xml", URI "/svc/a" and
			// service id "42"; extra fields are ignored, and fewer than three make nextToken
			// throw.
			java.util.StringTokenizer tokenizer = new java.util.StringTokenizer(headerLine, "!");
			_inContentType = tokenizer.nextToken();
			_requestURI = tokenizer.nextToken();
			System.String serviceId = tokenizer.nextToken();
			
			if (_trace.isActivated())
			{
				_trace.println("Request Content type = " + _inContentType);
				_trace.println("Request URI = " + _requestURI);
				_trace.println("Request ServiceId = " + serviceId);
			}
			
			_descriptor = com.quavanex.catjwsinfra.ServiceDescriptor.getDescriptorById(serviceId);
			_status = 200;
			
			System.Object service = _instances.get(serviceId);
			_trace.println(service != null ? "Using existing service" : "Instantiating service");
			if (service == null)
			{
				// Only a non-null instance is cached, so a failed instantiation is tried again on
				// the next request with that id.
				service = _bridge.instantiateService(_descriptor);
				if (service != null)
					_instances.put(serviceId, service);
			}
			
			if (service == null)
			{
				if (_trace.isActivated())
					_trace.println("Unable to instantiate service");
				_status = 400;
				// Written straight to the raw stream, not chunked, in the same form getOutput uses
				// but without queued messages, e.g. "400!<type>!\n".
				java.lang.StringBuffer errorHeader = new java.lang.StringBuffer().append(_status).append('!').append(_outContentType).append('!').append('\n');
				_out.write(com.ms.vjsharp.lang.StringImpl.getBytes(errorHeader.ToString()));
			}
			else
			{
				// An ordinal, case-sensitive search: "text/xml" selects _caaTransport, while a
				// type with no "text" anywhere in it selects _dsTransport.
				com.quavanex.catjwsinfra.IWsServerTransport transport = _inContentType.IndexOf("text", StringComparison.Ordinal) != - 1 ? _caaTransport : _dsTransport;
				com.quavanex.catjwsinfra.IWsRequest request = new IWsRequestSocketImpl(this, chunkedInput, chunkedOutput);
				_bridge.invokeService(transport, request, _descriptor, service);
			}
			
			_trace.println("->Ending output stream");
			// Runs on both paths, so the end-of-stream marker follows the error header as well.
			chunkedOutput.endOfStream();
			
			_trace.println("->Cleaning input stream");
			// Reads the remaining request body to its end, so none of it is left on the socket.
			while (chunkedInput.read() != - 1)
			{
			}
			
			if (_trace.isActivated())
			{
				_trace.println("->Response Status = " + _status);
				_trace.println("->Response Content type = " + _outContentType);
				_trace.println("<- CppSoapEngine.processRequest()");
			}
		}
		
		/// <summary> Emulates a request sent by WS over HTTP.</summary>
		public class IWsRequestSocketImpl : com.quavanex.catjwsinfra.IWsRequest
		{
			public java.io.InputStream input;
			public java.io.OutputStream output;
			/// <summary>
			/// Set after the response header line is written, so it is written once; processRequest
			/// creates a new request object for every request.
			/// </summary>
			public bool bHeaders;
			private CppSoapEngine _engine;
			
			public IWsRequestSocketImpl(CppSoapEngine enclosingInstance, java.io.InputStream inputStream, java.io.OutputStream outputStream)
			{
				_engine = enclosingInstance;
				input = inputStream;
				output = outputStream;
			}
			/// <summary>
			/// The length is never known in advance because the body is chunked.
			/// </summary>
			public virtual int getContentLength()
			{
				return - 1;
			}
			public virtual System.String getContentType()
			{
				return _engine._inContentType;
			}
			public virtual java.io.InputStream getInput()
			{
				return input;
			}
			public virtual System.String getRequestURI()
			{
				return _engine._requestURI;
			}
			public virtual void  sendError(int iStatus)
			{
				_engine._status = iStatus;
			}
			
			public virtual void  setContentLength(int contentLength)
			{
			}
			public virtual void  setContentType(System.String contentType)
			{
				_engine._outContentType = contentType;
			}
			/// <summary>
			/// Only Transfer-Encoding is answered, with "chunked"; every other name gives null.
			/// </summary>
			public virtual System.String getHeader(System.String iHeaderName)
			{
				if (iHeaderName.Equals("Transfer-Encoding", StringComparison.OrdinalIgnoreCase))
					return "chunked";
				return null;
			}
			public virtual java.io.OutputStream getOutput()
			{
				// The status and output content type must already be set when output is first
				// asked for. Example: status 200, type "text/xml", with "a" then "b" pushed, gives
				// "200!text/xml!b!a!\n" on the raw stream.
				if (!bHeaders)
				{
					java.lang.StringBuffer headers = new java.lang.StringBuffer();
					headers.append(_engine._status);
					headers.append('!');
					headers.append(_engine._outContentType);
					headers.append('!');
					while (!CppSoapEngine._messages.isEmpty())
					{
						headers.append(CppSoapEngine._messages.pop()).append('!');
					}
					headers.append('\n');
					_engine._out.write(com.ms.vjsharp.lang.StringImpl.getBytes(headers.ToString()));
					bHeaders = true;
				}
				return output;
			}
		}
	}
}
