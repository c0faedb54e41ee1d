/*
 * Serves as the SOAP Body element in both directions. For encoding, the constructor picks a child
 * encoder from the body's first entry, which may be a response, a call or a fault. Both
 * serialization passes delegate to that child, and the second pass wraps the child's output in an
 * opening and a closing Body tag. For decoding, the Body's single child element selects a
 * response, fault or call decoder and hands it the body's entry list, so the decoded object ends
 * up in that list. After writing, the namespace registry's reference count is checked to be
 * unchanged.
 */
using System;
using System.IO;
using javax.xml.@namespace;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyhttp;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjsystem.catjsyxmlparser;
 
namespace com.quavanex.catjwsinfra.transport.soap.literal {
     public class BodyEncoderDecoder : EncoderDecoder {
        /// <summary>
        /// Set by the first child element of Body, so a second child element is rejected.
        /// </summary>
        private bool gotMethod;
        private Body _body;        
        /// <summary>
        /// Child encoder chosen from the first entry; it stays null when the body has no entries or
        /// when its first entry is neither a Response, a Call nor a Fault.
        /// </summary>
        private EncoderDecoder _childSer;
        
        /**
         * Constructor used by the serializer
         * @param iBody The SOAP body to be serialized
         */
        public BodyEncoderDecoder(Body iBody) {
            _body = iBody;        
            // Only the first entry is looked at; this class encodes no further entries.
            if (_body.getEntries().size() > 0) {
                object entry = _body.getEntries().get(0);
                if (entry is Response) {
                    _childSer = new ResponseEncoderDecoder((Response) entry);        
                } else
                if (entry is Call) {
                    _childSer = new CallEncoderDecoder((Call) entry);        
                } else 
                if (entry is Fault) {
                    _childSer = new FaultEncoderDecoder((Fault) entry);
                }            
            }                      
        }       

        /// @java.throws com.quavanex.catjsystem.catjsyxmlparser.ParserException
        public override void startElement(string uri, string localName, ParserAttributes attributes, IDecodingContext context) {           
        }
        
        /// @java.throws com.quavanex.catjsystem.catjsyxmlparser.ParserException
        public override void endElement(string uri, string localName, IDecodingContext context) {
        }
        
        /// @java.throws com.quavanex.catjsystem.catjsyxmlparser.ParserException
        public override void characters(char[] ch, int start, int length) { 
        }

        /// @java.throws com.quavanex.catjsystem.catjsyxmlparser.ParserException
        public override ISaxParser startSubElement(string uri, string localName, ParserAttributes attributes, IDecodingContext context) {
            if (gotMethod) {
                throw new ParserException("Method may appear only once");
            }
            gotMethod = true;          
            // Chosen by the element's local name: any name ending in "Response", such as
            // getQuoteResponse, decodes as a response, the exact name "Fault" decodes as a fault,
            // and every other name decodes as a call.
            if (localName.EndsWith("Response")) {
              return new ResponseEncoderDecoder(_body.getEntries());
            } else if (localName.Equals("Fault")) {
              return new FaultEncoderDecoder(_body.getEntries());
            } else {
              return new CallEncoderDecoder(_body.getEntries());
            }
        }
        
        /// @java.throws com.quavanex.catjsystem.catjsyxmlparser.ParserException
        public override void endSubElement(string uri, string localName, IDecodingContext context) {
        }       

        /// @java.throws com.quavanex.catjsystem.catjsyhttp.TransportException
        public override void serializeFirstPass(IType type, object value, IEncodingContext context) {
            _childSer.serializeFirstPass(type, value, context);           
        }

        /// @java.throws com.quavanex.catjsystem.catjsyhttp.TransportException
        public override void serializeSecondPass(java.io.Writer writer, IType type, object value, NamespaceRegistry registry, IEncodingContext context) {
            // Snapshot of the registry's count, so that the check at the end catches any encoder
            // below that left a namespace referenced or released one too many.
            int initrefcount = registry.getReferencedNamespaceCount();
            try {
                string ns = "http://schemas.xmlsoap.org/soap/envelope/";
                NamespaceRegistry.Reference soapRef = registry.referenceNamespace(ns);
                // First : write tag to open Body
                writer.write("<");
                writer.write(soapRef.getPrefix());
                writer.write(":");
                writer.write("Body");

                // Second : write all necessary namespace prefixes for objects
                if (soapRef.getRefCount() == 1) {
                    // The namespace prefix is declared only when this is the
                    // first use of this namespace. 
                    writer.write(" xmlns:");
                    writer.write(soapRef.getPrefix());
                    writer.write("=\"");
                    writer.write(ns);
                    writer.write("\"");
                }
                writer.write(">");
                // The child content is written between the opening and closing tags, while the
                // SOAP namespace reference taken above is still counted.
                _childSer.serializeSecondPass(writer, type, value, registry, context);

                // Third : close Body tag
                writer.write("</");
                writer.write(soapRef.getPrefix());
                writer.write(":");
                writer.write("Body");
                writer.write(">");
                // Releases the reference taken above; on an IOException this step is skipped, but
                // the wrapped exception is thrown before the count check is reached.
                registry.dereferenceNamespace(ns);
            } catch (java.io.IOException e) {
                throw new TransportException("Error in body serialization", e);
            }

            if (initrefcount != registry.getReferencedNamespaceCount()) {
                throw new TransportException("Invalid namespace refcount");
            }
        }
    }
}
