/*
 * Decodes the body of a response message. startSubElement maps each child's local name to a
 * parameter index, with -1 standing for the return value, and picks the deserializer for that Java
 * class. It pushes the class on the context for nested decoders and, for replica types, passes the
 * schema along as extra info. endElement stores the collected return value into the first Response
 * in the entry list.
 */
using System;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyxmlparser;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.transport.soap;
namespace com.quavanex.catjwsinfra.transport.soap.literal
{
    /// <summary> Class to do the deserialization of the response message
    /// </summary>
    public partial class ResponseEncoderDecoder : EncoderDecoder
    {
        public ResponseEncoderDecoder(java.util.List iEntries)
        {
            _entries = iEntries;
        }

        public ResponseEncoderDecoder(Response iResponse)
        {
            _response = iResponse;
        }

        private Response _response;

        private IInterface _interface;

        private java.util.Map _wsdlToJavaMethodMap;

        private java.util.Map _nameToMethodMap;

        /// <summary>
        /// Maps a local element name to a boxed parameter index; -1 marks the return value.
        /// </summary>
        private java.util.Map _paramNameToIndex;

        private IMethod _method;

        private System.Object[] _params;

        private java.lang.Class[] _serializedArgTypes;

        private java.util.List _parameters;

        private java.lang.Class[] _argTypes;

        private int _currentIndex;

        private java.lang.reflect.Method _javaMethod;

        private System.Object _returnParam;

        private java.util.List _entries;

        /// <exception cref="com.quavanex.catjsystem.catjsyxmlparser.ParserException">
        /// </exception>
        public override void endElement(System.String uri, System.String localName, IDecodingContext context)
        {
            Response response = (Response)_entries.get(0);
            response.setReturnParam(_returnParam);
        }

        /// <exception cref="com.quavanex.catjsystem.catjsyxmlparser.ParserException">
        /// </exception>
        public override ISaxParser startSubElement(System.String uri, System.String localName, ParserAttributes attributes, IDecodingContext context)
        {
            if (!_paramNameToIndex.containsKey(localName))
                throw new com.quavanex.catjsystem.catjsyxmlparser.ParserException("Unknown parameter " + new javax.xml.@namespace.QName(uri, localName));
            _currentIndex = ((java.lang.Integer)_paramNameToIndex.get(localName)).intValue();
            // The serialized argument types, not the raw Java argument types, decide the
            // deserializer; index -1 uses the method's return type instead.
            java.lang.Class paramType = _currentIndex != -1 ? _serializedArgTypes[_currentIndex] : _javaMethod.getReturnType();
            ISoapDeserializable parser = context.getDeserializer(paramType);
            // Pushed so that the chosen deserializer, such as the structure decoder, can peek the
            // class it must instantiate.
            context.pushCurrentClass(paramType);
            IParameter parameter = _currentIndex != -1 ? (IParameter)_method.getParameters().get(_currentIndex) : _method.getReturnParameter();
            // The return parameter may be null, and only replica types pass their schema on to the
            // replica decoder.
            if (parameter != null && parameter.getType() is IReplicaType)
                context.setDecodingExtraInfo(((IReplicaType)parameter.getType()).getSchema());

            return parser;
        }

        private static CATTrace _trace = CATTrace.getTrace(typeof(ResponseEncoderDecoder)); //Logger instance
    }
}
