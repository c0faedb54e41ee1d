/*
 * Encodes and decodes one RPC call element whose children are the method's parameters. Encoding
 * runs in two passes over the same parameter values. The first pass registers referencable values
 * with the encoding context and lets their serializers walk them. The second pass writes the
 * method element in its interface's namespace, with one child per parameter that is marked nil,
 * written as an href to an id, or written with an id and its content, depending on what the
 * context reports. Decoding maps each child element's name to a parameter index and picks the
 * deserializer for that index; when the call element ends, a Call built from the method and
 * parameter array is added to the shared entry list.
 */
using System;
using javax.xml.@namespace;
using com.ms.vjsharp.lang;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyhttp;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.transport.soap;
using com.quavanex.catjsystem.catjsyxmlparser;


namespace com.quavanex.catjwsinfra.transport.soap.literal {
     public partial class CallEncoderDecoder : EncoderDecoder {
        

        private IInterface _interface; // The method interface
        private java.util.Map _wsdlToJavaMethodMap; // The map of method names
        private java.util.Map _nameToMethodMap; // All methods in the interface by name 
        private java.util.Map _paramNameToIndex; // The index for each parameter
        
        private IMethod _method; // Current method of this invocation
        private object[] _params; // Parameters of the call
        private java.lang.Class[] _serializedArgTypes; // Argument types to serialize
        private java.util.List _parameters; // The parameters of the method
        private java.lang.Class[] _argTypes; // The argument types of the method        
        private int _currentIndex; // Index of the current parameter               
        private string _globalId;
        private string _hrefId;
        private java.util.List _entries; // The entires for the body
        private static CATTrace _trace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(CallEncoderDecoder));

        // constructor used by deserialization call.
        public CallEncoderDecoder(java.util.List iEntries) {
            // The list is shared with the caller, so the Call built in endElement becomes visible
            // there; only this constructor sets _entries.
            _entries = iEntries;
        }

        // constructor for serialization
        public CallEncoderDecoder(Call iCall) {
            // Takes the method and the argument array that both serialization passes iterate over.
            _method = iCall.getMethod();
            _params = iCall.getParams();
        }

        /// @java.throws com.quavanex.catjsystem.catjsyxmlparser.ParserException
        public override void endElement(string uri, string localName, IDecodingContext context) {
            // No need to handle idRef     
            Call call =  new Call(_method, _params);
            // The call is added when the call element closes, after all of its children have been
            // handled.
            _entries.add(call);
        }
        
        /// @java.throws com.quavanex.catjsystem.catjsyxmlparser.ParserException
        public override void characters(char[] ch, int start, int length) { // no characters
            
        }

        /// @java.throws com.quavanex.catjsystem.catjsyxmlparser.ParserException
        public override ISaxParser startSubElement(string uri, string localName, ParserAttributes attributes, IDecodingContext context) {
            
            // Save the id attributes
            _globalId = context.getIdAttribute(attributes);
            // The id and href of each parameter element are kept in fields and replaced by the
            // next child's values.
            _hrefId = context.getHrefAttribute(attributes);

            string name = localName;
            // Find the index for this parameter
            if (!_paramNameToIndex.containsKey(name)) {
                // A child whose local name is not a known parameter name stops parsing, and the
                // message shows the qualified name.
                throw new ParserException("Unknown parameter " + new QName(uri, localName));                
            }

            _currentIndex = ((java.lang.Integer) _paramNameToIndex.get(name)).intValue();
                
            // The deserializer is chosen by the serialized argument type at that index, and the
            // same class is pushed on the context before the child is parsed.
            ISoapDeserializable deserializerAttribute = context.getDeserializer(_serializedArgTypes[_currentIndex]);
            context.pushCurrentClass(_serializedArgTypes[_currentIndex]);

            // Try to set the extra info of the serialiser
            IParameter parameter = (IParameter) _parameters.get(_currentIndex);
            // For a replica-typed parameter, its schema is passed to the context as decoding extra
            // info for the deserializer of this child.
            if (parameter.getType() is IReplicaType) {
                context.setDecodingExtraInfo(((IReplicaType) parameter.getType()).getSchema());
            }
            return deserializerAttribute;
        }
        
        /// @java.throws com.quavanex.catjsystem.catjsyhttp.TransportException
        public override void serializeSecondPass(java.io.Writer writer, IType iType, object value, NamespaceRegistry registry, IEncodingContext context) {
            int initrefcount = registry.getReferencedNamespaceCount();
            try {
                // The method element takes the namespace of its interface's name, not the
                // namespace of the method name.
                string ns = _method.getInterface().getName().getNamespaceURI();
                NamespaceRegistry.Reference methodNsRef = registry.referenceNamespace(ns);

                // First : write tag to open Method
                writer.write("<");
                writer.write(methodNsRef.getPrefix());
                writer.write(":");
                string methodName = _method.getName().getLocalPart();
                writer.write(methodName);
                // The prefix is declared only at the first reference count, which means no
                // enclosing element has declared it yet.
                if (methodNsRef.getRefCount() == 1) {
                    writer.write(" xmlns:");
                    writer.write(methodNsRef.getPrefix());
                    writer.write("=\"");
                    writer.write(ns);
                    writer.write("\"");
                }

                // Referenced once for the whole call, since any parameter may need xsi:nil, and
                // released after the closing tag.
                NamespaceRegistry.Reference xsiRef = registry.referenceNamespace("http://www.w3.org/2001/XMLSchema-instance");
                if (xsiRef.getRefCount() == 1) {
                    writer.write(" xmlns:");
                    writer.write(xsiRef.getPrefix());
                    writer.write("=\"");
                    writer.write("http://www.w3.org/2001/XMLSchema-instance");
                    writer.write("\"");
                }
                writer.write(">");

                // Serialize the parameters of the Call
                java.util.List paramsList = _method.getParameters();
                int size = paramsList.size();
                // Parameter i is paired with _params[i], so the argument array needs at least one
                // entry per declared parameter, in the same order.
                for (int i = 0; i < size; i++) {
                    IParameter param = (IParameter) paramsList.get(i);

                    //   Write name of argument
                    string paramName = param.getName().getLocalPart();
                    writer.write("<");
                    writer.write(paramName);

                    // dereference arg value from _params array
                    object paramValue = dereference(_params[i], param.getDirections());

                    // Declaration of non-standard namespace for local tree
                    IType paramType = param.getType();
                    string paramNs = paramType.getName().getNamespaceURI();
                    // Types in the XML Schema namespace get no declaration; any other type
                    // namespace is referenced around this one parameter element and released at
                    // its end.
                    if (!StringImpl.equals(paramNs, "http://www.w3.org/2001/XMLSchema")) {
                        NamespaceRegistry.Reference paramNsRef = registry.referenceNamespace(paramNs);
                        if (paramNsRef.getRefCount() == 1) {
                            writer.write(" xmlns:");
                            writer.write(paramNsRef.getPrefix());
                            writer.write("=\"");
                            writer.write(paramNs);
                            writer.write("\"");
                        }
                    }

                    if (paramValue == null) {
                        writer.write(" xsi:nil=\"true\"/>");
                    } else {

                        // The context's number picks the form. A negative number n writes an empty
                        // element with href "#id-" followed by -n, so -3 gives href="#id-3". Zero
                        // writes plain content. A positive number writes id="id-" and the number
                        // before the content, so 3 gives id="id-3".
                        int idRef = context.registerSecondPass(paramValue);
                        if (idRef < 0) {
                            writer.write(" href=\"#id-");
                            writer.write("" + (-idRef));
                            writer.write("\"/>");
                        } else {
                            if (idRef == 0) {
                                writer.write(">");
                            } else {
                                writer.write(" id=\"id-");
                                writer.write("" + idRef);
                                writer.write("\">");
                            }
                            // The serializer is looked up from the value's runtime class, while
                            // the declared parameter type is passed along to it.
                            java.lang.Class prmClass = ObjectImpl.getClass(paramValue);
                            ISoapSerializable ser = context.getSerializer(prmClass);
                            ser.serializeSecondPass(writer, paramType, paramValue, registry, context);
                            writer.write("</");
                            writer.write(paramName);
                            writer.write(">");
                        }
                    }
                    if (!StringImpl.equals(paramNs, "http://www.w3.org/2001/XMLSchema")) {
                        registry.dereferenceNamespace(paramNs);
                    }
                }

                // Third : close method tag
                writer.write("</");
                writer.write(methodNsRef.getPrefix());
                writer.write(":");
                writer.write(methodName);
                writer.write(">");
                // Released in the reverse order of reference, after the method element is closed.
                registry.dereferenceNamespace("http://www.w3.org/2001/XMLSchema-instance");
                registry.dereferenceNamespace(ns);

            } catch (TransportException te) {
                throw (te);
            } catch (Exception e) {
                throw new TransportException("Internal error", ThrowableWrapper.wrapThrowable(e));
            }

            // The count must match the snapshot taken on entry, so every reference taken inside
            // the method and its serializers must have been released.
            if (initrefcount != registry.getReferencedNamespaceCount()) {
                throw new TransportException("Invalid namespace refcount");
            }
        }    
        // First pass over the arguments
        /// @java.throws com.quavanex.catjsystem.catjsyhttp.TransportException
        public override void serializeFirstPass(IType type, object value, IEncodingContext context) {

            try {
                java.util.List parameters = _method.getParameters();
                int size = parameters.size();
                for (int i = 0; i < size; i++) {
                    IParameter param = (IParameter) parameters.get(i);
                    // dereference arg value 
                    object paramValue = dereference(_params[i], param.getDirections());
                    IType paramType = param.getType();

                    // Null arguments are skipped here, matching the nil element written in the
                    // second pass.
                    if (paramValue != null) {
                        java.lang.Class argClass = ObjectImpl.getClass(paramValue);
                        // Only referencable classes are registered, and the value's serializer
                        // runs its own first pass only when registerFirstPass returns true.
                        if (context.isReferencable(argClass) && context.registerFirstPass(paramValue)) {
                            ISoapSerializable ser = context.getSerializer(argClass);
                            ser.serializeFirstPass(paramType, paramValue, context);
                        }
                    }
                }
            } catch (TransportException te) {
                throw te;
            } catch (Exception e) {
                throw new TransportException("Internal error", ThrowableWrapper.wrapThrowable(e));
            }
        }

        /// <summary>
        /// Callback that fills parameter slot _rank once a referenced value is known; _paramClass
        /// is the declared parameter class and _valueClass is the class passed to setValue.
        /// </summary>
        private class ResolveCallback : ISoapResolveCallback {

            private IParameter _parameter;
            private object[] _params;
            private int _rank;
            private java.lang.Class _paramClass;
            private java.lang.Class _valueClass;

            public ResolveCallback(IParameter parameter, object[] @params, int rank, java.lang.Class paramClass, java.lang.Class valueClass) {
                _parameter = parameter;
                _params = @params;
                _rank = rank;
                _paramClass = paramClass;
                _valueClass = valueClass;
            }

            /// <summary>
            /// Puts the value referenced by an href in its place: into the holder of an out or
            /// in/out parameter (created if needed), otherwise as the parameter itself.
            /// </summary>
            public virtual void resolve(object value) {
                // The holder path works by reflection, so the parameter class needs a usable
                // no-argument constructor when the slot is empty, and a setValue method whose
                // parameter type is exactly _valueClass.
                if (java.lang.Class.FromType(typeof(com.quavanex.catjwsinfra.catjwsitype.Holder)).isAssignableFrom(_paramClass)) {
                    if (_params[_rank] == null) {
                        _params[_rank] = _paramClass.newInstance();
                    }
                    _paramClass.getMethod("setValue", new java.lang.Class[] { _valueClass }).invoke(_params[_rank], new object[] { value });
                } else {
                    _params[_rank] = value;
                }
            }
        }
       
    }

}
