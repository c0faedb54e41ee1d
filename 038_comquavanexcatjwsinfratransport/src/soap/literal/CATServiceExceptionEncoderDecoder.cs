/*
 * Converts a CATServiceException to and from its SOAP literal XML form. Decoding is driven by
 * SAX-style callbacks on a single instance: startElement records the current tag, characters
 * stores that tag's text in the matching field, and the end of the CATServiceException element
 * builds the exception and hands it to the decoding context. Nested elements come back to the same
 * instance because startSubElement returns it. Encoding writes the root element in the framework
 * namespace with localizedMessage, message, code and errorArguments children. It takes and
 * releases namespace references on the registry and verifies at the end that the count is back
 * where it started.
 */
using System.IO;
using System.Collections;
using javax.xml.@namespace;
using com.ms.vjsharp.lang;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyhttp;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjsystem.catjsyxmlparser;

namespace com.quavanex.catjwsinfra.transport.soap.literal {
     public class CATServiceExceptionEncoderDecoder : EncoderDecoder {
        
        /// <summary>
        /// Local name of the root element, used both to detect the end of decoding and as the tag
        /// that is written.
        /// </summary>
        private const string ERROR_TAG = "CATServiceException";
        public int code;
        public string localizedMessage;
        public string message;
        public string[] errorArguments;
        /// <summary>
        /// Collects the text of each stringItem element, in document order, until the root element
        /// closes.
        /// </summary>
        public java.util.List list = new java.util.ArrayList();
        /// <summary>
        /// Local name of the element whose text is being received; it is null between elements so
        /// that stray text is ignored.
        /// </summary>
        public string currentTag;

        /// @java.throws com.quavanex.catjsystem.catjsyxmlparser.ParserException
        public override void startElement(string uri, string localName, ParserAttributes attributes, IDecodingContext context) {            
            currentTag = localName;
            // Each stringItem is one argument, an empty one too; its text is appended in characters().
            if (StringImpl.equals(localName, "stringItem")) {
                list.add("");
            }
        }

        /// @java.throws com.quavanex.catjsystem.catjsyxmlparser.ParserException
        public override void endElement(string uri, string localName, IDecodingContext context) {
            // Cleared on every end tag, so characters() drops any whitespace between a closing tag
            // and the next opening tag.
            currentTag = null;
            if (StringImpl.equals(localName, ERROR_TAG)) {
                // The collected items become the argument array in their original order, and the
                // exception is built from the code, the message and these arguments.
                errorArguments = new string[list.size()];
                list.toArray(errorArguments);
                context.setCurrentObject(new CATServiceException(code, message, errorArguments));
            }
        }

        /// @java.throws com.quavanex.catjsystem.catjsyxmlparser.ParserException
        public override void characters(char[] ch, int start, int length) {                             
            if (currentTag == null) {
                return;
            }
            string str = new string(ch, start, length);
            if (StringImpl.equals(currentTag, "localizedMessage")) {
                localizedMessage = Util.decodeValue(str);
            } else if (StringImpl.equals(currentTag, "message")) {
                message = Util.decodeValue(str);                
            } else if (StringImpl.equals(currentTag, "code")) {
                // The whole text of the code element is parsed as a decimal int; non-numeric text
                // throws from parseInt.
                code = java.lang.Integer.parseInt(str);
            } else if (StringImpl.equals(currentTag, "stringItem")) {
                // Appends to the last item rather than replacing it, because a parser may deliver
                // one text node in several chunks: the chunks "ab" and "c" give "abc".
                list.set(list.size() - 1, (string) list.get(list.size() - 1) + Util.decodeValue(str));
            }
        }

        /// @java.throws com.quavanex.catjsystem.catjsyxmlparser.ParserException
        public override ISaxParser startSubElement(string uri, string localName, ParserAttributes attributes, IDecodingContext context) {            
            // The same instance handles all nested elements, so its fields see the whole tree.
            return this;
        }
        
        /// @java.throws com.quavanex.catjsystem.catjsyxmlparser.ParserException
        public override void endSubElement(string uri, string localName, IDecodingContext context) {
        }        

        /// @java.throws com.quavanex.catjsystem.catjsyhttp.TransportException
        public override void serializeSecondPass(java.io.Writer writer, IType type, object value, NamespaceRegistry registry, IEncodingContext context) {
            
            int initrefcount = registry.getReferencedNamespaceCount();
            string errorNamespace = "urn:com:quavanex:CATJWSInfra";
            NamespaceRegistry.Reference errorNsRef = registry.referenceNamespace(errorNamespace);
            try {
                writer.write("<");
                writer.write(errorNsRef.getPrefix());
                writer.write(":");
                writer.write("" + ERROR_TAG);

                // Second : write all necessary namespace prefixes for objects
                if (errorNsRef.getRefCount() == 1) {
                    writer.write(" xmlns:");
                    writer.write(errorNsRef.getPrefix());
                    writer.write("=\"");
                    writer.write(errorNamespace);
                    writer.write("\"");
                }
                writer.write(">");
                // The value must be a CATServiceException; any other type fails the cast.
                CATServiceException exception = (CATServiceException) value;
                writer.write("<localizedMessage>");
                writer.write(Util.encodeValue(exception.getLocalizedMessage()));
                writer.write("</localizedMessage>");
                writer.write("<message>");
                writer.write(Util.encodeValue(exception.getMessage()));
                writer.write("</message>");
                writer.write("<code>");
                writer.write("" + exception.getErrorCode());
                writer.write("</code>");
                writer.write("<errorArguments");
                // The XML Schema instance namespace is needed for the xsi:nil attribute, which is
                // written when there are no arguments.
                NamespaceRegistry.Reference xsiRef = registry.referenceNamespace("http://www.w3.org/2001/XMLSchema-instance");
                if (xsiRef.getRefCount() == 1) {
                    writer.write(" xmlns:");
                    writer.write(xsiRef.getPrefix());
                    writer.write("=\"");
                    writer.write("http://www.w3.org/2001/XMLSchema-instance");
                    writer.write("\"");
                }
                string[] argsArray = exception.getErrorArguments();
                // Null and empty argument arrays are written the same way, as a self-closing nil
                // element, so the decoder sees no stringItem and yields an empty array.
                if (argsArray == null || argsArray.Length == 0) {
                    writer.write(" xsi:nil=\"true\"/>");
                } else {
                    // Declaration of CATWSIError namespace
                    NamespaceRegistry.Reference argumentsNsRef = registry.referenceNamespace("urn:com:quavanex:CATJWSInfra");
                    if (argumentsNsRef.getRefCount() == 1) {
                        writer.write(" xmlns:");
                        writer.write(xsiRef.getPrefix());
                        writer.write("=\"");
                        writer.write("urn:com:quavanex:CATJWSInfra");
                        writer.write("\"");
                    }
                    writer.write(">");
                    
                    // Each argument becomes one prefixed stringItem with its text encoded; for the
                    // arguments "a" and "b", two items are written.
                    for (int i = 0; i < argsArray.Length; i++) {

                        writer.write("<");
                        writer.write(argumentsNsRef.getPrefix());
                        writer.write(":");
                        writer.write("" + "stringItem>");
                        writer.write(Util.encodeValue(argsArray[i]));
                        writer.write("</");
                        writer.write(argumentsNsRef.getPrefix());
                        writer.write(":");
                        writer.write("" + "stringItem>");
                    }

                    writer.write("</errorArguments>");                  
                    // Balances the reference taken for the arguments, which is only taken in this
                    // branch.
                    registry.dereferenceNamespace("urn:com:quavanex:CATJWSInfra");                   
                }
                // Balances the XML Schema instance reference taken before the branch.
                registry.dereferenceNamespace("http://www.w3.org/2001/XMLSchema-instance");
                writer.write("</");
                writer.write(errorNsRef.getPrefix());
                writer.write(":");
                writer.write("" + ERROR_TAG + ">");

            } catch (java.io.IOException e) {
                throw new TransportException("I/O exception while serializing a CATServiceException, value = " + value, e);
            }
            // Releases the root namespace outside the try block, so this line is not reached if an
            // IOException was thrown.
            registry.dereferenceNamespace(errorNamespace);
            if (initrefcount != registry.getReferencedNamespaceCount()) {
                throw new TransportException("Invalid namespace refcount");
            }
        }

        public CATServiceExceptionEncoderDecoder() {
            code = 0;
            list = new java.util.ArrayList();
        }
    }
}
