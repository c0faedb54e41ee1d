/*
 * Reads and writes a SOAP 1.1 Fault element. The list constructor is for decoding and the Fault
 * constructor is for encoding, and each path uses only the field its constructor set. While
 * decoding, the name of the element last started routes text into the code or the reason. The
 * detail child is handed to a CATServiceExceptionEncoderDecoder, and its result is collected when
 * that child closes. The Fault itself is built when the Fault element ends.
 */
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyxmlparser;
using com.quavanex.catjwsinfra.catjwsitools.model;

namespace com.quavanex.catjwsinfra.transport.soap.literal
{
	/// <summary>
	/// A SOAP 1.1 fault: faultcode (Client for a Sender fault, Server for a Receiver fault),
	/// faultstring (the exception message) and a detail holding the CATServiceException. Decoding
	/// adds a Fault to the body entries; without a detail the exception is rebuilt from the
	/// fault string.
	/// </summary>
	public class FaultEncoderDecoder : EncoderDecoder
	{
		private Fault _fault;
		private java.util.List _entries;
		/// <summary>
		/// This is set on every start and cleared on every end, so text that follows a child's end
		/// tag is not collected.
		/// </summary>
		private string _currentTag;
		private System.Text.StringBuilder _code = new System.Text.StringBuilder();
		private System.Text.StringBuilder _reason = new System.Text.StringBuilder();
		private CATServiceException _exception;

		/// <summary>
		/// Used for writing; _entries stays null, so this instance cannot finish decoding.
		/// </summary>
		public FaultEncoderDecoder(Fault iFault)
		{
			_fault = iFault;
		}

		/// <summary>
		/// Used for reading; _fault stays null, so serializeSecondPass needs the other constructor.
		/// </summary>
		public FaultEncoderDecoder(java.util.List iEntries)
		{
			_entries = iEntries;
		}

		public override void startElement(string uri, string localName, ParserAttributes attributes, IDecodingContext context)
		{
			_currentTag = localName;
		}

		public override void characters(char[] ch, int start, int length)
		{
			if (Constants.ELEM_FAULT_CODE_SOAP11.Equals(_currentTag))
				_code.Append(ch, start, length);
			else if ("faultstring".Equals(_currentTag))
				_reason.Append(ch, start, length);
		}

		public override ISaxParser startSubElement(string uri, string localName, ParserAttributes attributes, IDecodingContext context)
		{
			if (localName.Equals("detail"))
				return new CATServiceExceptionEncoderDecoder();
			// Every child other than detail, such as faultcode or faultstring, is parsed by this
			// same instance, so startElement and characters see it.
			return this;
		}

		public override void endSubElement(string uri, string localName, IDecodingContext context)
		{
			if (localName.Equals("detail") && context.getCurrentObject() is CATServiceException)
				_exception = (CATServiceException)context.getCurrentObject();
		}

		public override void endElement(string uri, string localName, IDecodingContext context)
		{
			_currentTag = null;
			if (!localName.Equals(Constants.ELEM_FAULT))
				return;
			string code = _code.ToString().Trim();
			// This strips any prefix: "soapenv:Client" becomes "Client". Without a colon, IndexOf
			// gives -1 and Substring(0) keeps the whole code.
			code = code.Substring(code.IndexOf(':') + 1);
			if (_exception == null)
				_exception = new CATServiceException(CATErrorConstants.INTERNAL, Util.decodeValue(_reason.ToString()), null);
			// The fault takes the place of the Response the client put in ahead of the reply.
			_entries.clear();
			// Any code other than Client, including Server or an unknown one, becomes a Receiver
			// fault.
			_entries.add(new Fault(_exception, code.Equals("Client") ? Constants.ELEM_FAULT_CODE_SENDER : Constants.ELEM_FAULT_CODE_RECEIVER));
		}

		public override void serializeSecondPass(java.io.Writer writer, IType type, object value, NamespaceRegistry registry, IEncodingContext context)
		{
			NamespaceRegistry.Reference soapRef = registry.referenceNamespace(Constants.NS_URI_SOAP_ENV);
			string prefix = soapRef.getPrefix();
			writer.write("<" + prefix + ":" + Constants.ELEM_FAULT);
			// The namespace is declared only when this is its sole reference. Inside an Envelope
			// that has already declared it, the declaration is not repeated.
			if (soapRef.getRefCount() == 1)
				writer.write(" xmlns:" + prefix + "=\"" + Constants.NS_URI_SOAP_ENV + "\"");
			writer.write(">");
			// This mirrors the decoding: Sender is written as Client and any other code as Server.
			writer.write("<" + Constants.ELEM_FAULT_CODE_SOAP11 + ">" + prefix + ":" + (Constants.ELEM_FAULT_CODE_SENDER.Equals(_fault.getCode()) ? "Client" : "Server") + "</" + Constants.ELEM_FAULT_CODE_SOAP11 + ">");
			writer.write("<faultstring>" + Util.encodeValue(_fault.getException().getMessage()) + "</faultstring>");
			writer.write("<detail>");
			new CATServiceExceptionEncoderDecoder().serializeSecondPass(writer, type, _fault.getException(), registry, context);
			writer.write("</detail>");
			writer.write("</" + prefix + ":" + Constants.ELEM_FAULT + ">");
			// This balances the referenceNamespace call above so the reference count returns to
			// its earlier value.
			registry.dereferenceNamespace(Constants.NS_URI_SOAP_ENV);
		}
	}
}
