using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyxmlparser;
using com.quavanex.catjwsinfra.catjwsitools.model;

namespace com.quavanex.catjwsinfra.transport.soap.literal
{
	/// <summary>
	/// The SOAP envelope: decodes the Body into the envelope's body (the Header is read and
	/// ignored) and writes the XML declaration, the Envelope element and its Body.
	/// </summary>
	public class EnvelopeEncoderDecoder : EncoderDecoder
	{
		private Envelope _envelope;
		private BodyEncoderDecoder _bodySer;

		public EnvelopeEncoderDecoder(Envelope iEnvelope)
		{
			_envelope = iEnvelope;
		}

		public override ISaxParser startSubElement(string uri, string localName, ParserAttributes attributes, IDecodingContext context)
		{
			if (localName.Equals(Constants.ELEM_BODY))
				return new BodyEncoderDecoder(_envelope.getBody());
			if (localName.Equals(Constants.ELEM_HEADER))
				return new Skipped();
			throw new ParserException("Unexpected element " + localName + " in SOAP envelope");
		}

		public override void serializeFirstPass(IType type, object value, IEncodingContext context)
		{
			_bodySer = new BodyEncoderDecoder(_envelope.getBody());
			_bodySer.serializeFirstPass(type, value, context);
		}

		public override void serializeSecondPass(java.io.Writer writer, IType type, object value, NamespaceRegistry registry, IEncodingContext context)
		{
			if (_bodySer == null)
				_bodySer = new BodyEncoderDecoder(_envelope.getBody());
			NamespaceRegistry.Reference soapRef = registry.referenceNamespace(Constants.NS_URI_SOAP_ENV);
			writer.write(Constants.XML_DECL);
			writer.write("<" + soapRef.getPrefix() + ":" + Constants.ELEM_ENVELOPE + " xmlns:" + soapRef.getPrefix() + "=\"" + Constants.NS_URI_SOAP_ENV + "\">");
			_bodySer.serializeSecondPass(writer, type, value, registry, context);
			writer.write("</" + soapRef.getPrefix() + ":" + Constants.ELEM_ENVELOPE + ">");
			registry.dereferenceNamespace(Constants.NS_URI_SOAP_ENV);
			writer.flush();
		}

		/// <summary>An element whose content is not used (the SOAP header).</summary>
		private class Skipped : EncoderDecoder
		{
		}
	}
}
