/*
 * Decodes and encodes Replica values carried as literal XML. On decoding, startElement opens a
 * fresh ReplicaParser and, when a schema name came in through the decoding context, opens a
 * synthetic root element for it. Child SAX events then go straight to that parser through
 * startSubElement, and endElement closes the root, ends the document and publishes the built
 * Replica. On encoding, the second pass marshals the Replica to the writer.
 */
using System;
using com.quavanex.catjsystem.catjsyreplica;
using com.quavanex.catjsystem.catjsyxmlparser;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.transport.soap;
using System.IO;

namespace com.quavanex.catjwsinfra.transport.soap.literal
{
	public class Replica2EncoderDecoder : EncoderDecoder
	{
		private const System.String schemaInstanceNamespace = "http://www.w3.org/2001/XMLSchema-instance";
		private const System.String schemaLocation = "schemaLocation";
		private const System.String schemaInstancePrefix = "xsi";
		private const System.String xsdSuffix = ".xsd";
		public ReplicaParser _replicaParser;
		public System.String _xsdReferencedInWSDL;
		public System.String _theReplicaNamespace;

		public override void  endElement(System.String uri, System.String localName, IDecodingContext context)
		{
			if (_theReplicaNamespace != null)
			{
				// Closes the root opened in startElement, using the schema name as both local and
				// qualified name, then ends the two prefix mappings in reverse order.
				_replicaParser.endElement(_theReplicaNamespace, _xsdReferencedInWSDL, _xsdReferencedInWSDL);
				_replicaParser.endPrefixMapping(schemaInstancePrefix);
				_replicaParser.endPrefixMapping("");
			}
			_replicaParser.endDocument();
			// A value flagged as null in startElement yields null instead of the parsed replica.
			context.setCurrentObject((_isNull || _replicaParser == null)?null:_replicaParser.getReplica());
			// Dropped so that each element starts with a new parser.
			_replicaParser = null;
			return ;
		}

		public override void  endSubElement(System.String uri, System.String localName, IDecodingContext context)
		{
		}

		public override void  startElement(System.String uri, System.String localName, ParserAttributes attributes, IDecodingContext context)
		{
			_isNull = context.isNullValue(attributes);
			System.Object xsdObj = context.getDecodingExtraInfo();
			if (xsdObj != null)
				_xsdReferencedInWSDL = (System.String) xsdObj;
			else
				_xsdReferencedInWSDL = null;
			_replicaParser = new ReplicaParser();
			_replicaParser.startDocument();
			// Reset so that endElement does not close a root left over from a previous element.
			_theReplicaNamespace = null;
			if (_xsdReferencedInWSDL != null)
			{
				// For a schema "Parts" this gives "urn:com:quavanex:plmdataset:Parts".
				_theReplicaNamespace = "urn:com:quavanex:plmdataset" + ":" + _xsdReferencedInWSDL;
				// The schema namespace becomes the default namespace, and xsi is bound for the
				// schemaLocation attribute.
				_replicaParser.startPrefixMapping("", _theReplicaNamespace);
				_replicaParser.startPrefixMapping(schemaInstancePrefix, schemaInstanceNamespace);
				ParserAttributes attr = new ParserAttributes();
				// The schemaLocation value is "namespace location", e.g.
				// "urn:com:quavanex:plmdataset:Parts Parts.xsd".
				attr.addAttribute(schemaInstanceNamespace, schemaLocation, schemaInstancePrefix + ':' + schemaLocation, "CDATA", _theReplicaNamespace + ' ' + _xsdReferencedInWSDL + xsdSuffix);
				_replicaParser.startElement(_theReplicaNamespace, _xsdReferencedInWSDL, _xsdReferencedInWSDL, attr);
			}
			
			return ;
		}

		public override ISaxParser startSubElement(System.String uri, System.String localName, ParserAttributes attributes, IDecodingContext context)
		{
			// Every child element is handed to the replica parser, so the parser sees it inside
			// the synthetic root.
			return _replicaParser;
		}

		/// <exception cref="com.quavanex.catjsystem.catjsyhttp.TransportException">
		/// </exception>
		public override void  serializeSecondPass(java.io.Writer writer, IType type, System.Object value, com.quavanex.catjsystem.NamespaceRegistry registry, IEncodingContext context)
		{
			Replica replicaValue = (Replica) value;
			// comme un not
			bool noView = !replicaValue.isRuntimeViewDefined();
			// A partir de l'IType on determine s'il s'agit d'un type Replica
			// ou d'un ReplicaW3C
			bool emitProlog = (type is IReplicaType) && ((IReplicaType) type).getSchema() != null;
			try
			{
				// Only IOException is converted to TransportException; the Replica's own
				// marshalling does the writing.
				replicaValue.marshall(writer, noView, false, emitProlog, registry);
			}
			catch (java.io.IOException)
			{
				throw new com.quavanex.catjsystem.catjsyhttp.TransportException("Error during Replica serialization");
			}
			return ;
		}
	}
}
