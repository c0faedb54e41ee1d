/*
 * Decodes the parameters of a literal SOAP call or response into a method's argument array, and
 * encodes a response and its structures back to XML. The call and response decoders find the
 * interface method from the element's local name. They build a map from parameter names to
 * indexes, then place each decoded child value into its slot, going through the holder when the
 * parameter's class is a Holder. Encoding runs in two passes over the same values. The first pass
 * lets the context register referencable values. In the second pass writeValue asks the context,
 * through registerSecondPass, whether to write each value inline, with an id, or as an href.
 */
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyxmlparser;
using com.quavanex.catjwsinfra.catjwsitools.model;

namespace com.quavanex.catjwsinfra.transport.soap.literal
{
    /// <summary>What the call and response codecs share to decode the parameters of a method.</summary>
    internal class MethodCodecSupport
    {
        /// <summary>
        /// Any parameter class assignable to this class is a holder: its value is read with a
        /// no-argument getValue and written with setValue, both found by reflection.
        /// </summary>
        public static readonly java.lang.Class HOLDER = java.lang.Class.FromType(typeof(com.quavanex.catjwsinfra.catjwsitype.Holder));

        /// <summary>The method of the service interface with this (local) name.</summary>
        public static IMethod findMethod(IInterface itf, string name)
        {
            // Only the local part of each method name is compared, so the namespace plays no part.
            // With two methods of the same local name, the first in the interface's list wins;
            // with none, a ParserException is thrown.
            java.util.List methods = itf.getMethods();
            for (int i = 0; i < methods.size(); i++)
                if (((IModelElement)methods.get(i)).getName().getLocalPart().Equals(name))
                    return (IMethod)methods.get(i);
            throw new ParserException("Unknown method " + name);
        }

        /// <summary>The class of the value carried in the XML: the held class for a holder parameter.</summary>
        public static java.lang.Class[] serializedTypes(java.lang.Class[] argTypes)
        {
            // The result is a new array parallel to argTypes. Holder classes are replaced by the
            // return type of their getValue, and other classes are copied as they are. For
            // example, with String and a holder whose getValue returns Integer, the result is
            // String and Integer.
            java.lang.Class[] types = new java.lang.Class[argTypes.Length];
            for (int i = 0; i < argTypes.Length; i++)
                types[i] = HOLDER.isAssignableFrom(argTypes[i]) ? argTypes[i].getMethod("getValue", new java.lang.Class[0]).getReturnType() : argTypes[i];
            return types;
        }

        /// <summary>Puts a decoded value in place: into the holder (made if needed) or as the parameter.</summary>
        public static void store(object[] @params, int index, java.lang.Class argType, java.lang.Class valueType, object value)
        {
            // For a holder, the slot may already hold one, as the call decoder makes them up
            // front. A new one is made only when the slot is null, which needs a public
            // no-argument constructor. setValue is looked up with valueType exactly, which
            // serializedTypes takes from getValue's return type.
            if (HOLDER.isAssignableFrom(argType))
            {
                if (@params[index] == null)
                    @params[index] = argType.newInstance();
                argType.getMethod("setValue", new java.lang.Class[] { valueType }).invoke(@params[index], new object[] { value });
            }
            else
                @params[index] = value;
        }

        /// <summary>Writes one element holding a value through the codec of its class (xsi:nil for null, href for a shared value).</summary>
        public static void writeValue(java.io.Writer writer, string name, IType type, object value, NamespaceRegistry registry, IEncodingContext context)
        {
            // The element name is written without a prefix. Only the type's namespace may be
            // declared on the element.
            writer.write("<" + name);
            string ns = type.getName().getNamespaceURI();
            // A type in no namespace, or in the XML Schema namespace, gets no namespace handling
            // at all. In those cases the reference at the top and the dereference at the end are
            // both skipped.
            bool declared = ns != null && !ns.Equals(com.quavanex.catjwsinfra.transport.soap.Constants.NS_URI_2001_SCHEMA_XSD);
            if (declared)
            {
                NamespaceRegistry.Reference reference = registry.referenceNamespace(ns);
                // A count of 1 means no enclosing element has this namespace referenced, so its
                // xmlns is declared here. The dereference at the end undoes this reference, so
                // sibling elements declare it again.
                if (reference.getRefCount() == 1)
                    writer.write(" xmlns:" + reference.getPrefix() + "=\"" + ns + "\"");
            }
            if (value == null)
                writer.write(" xsi:nil=\"true\"/>");
            else
            {
                // The sign of the returned number picks the form. A negative number writes an
                // empty element pointing to an id: -3 gives href="#id-3". Zero writes the value
                // inline with no id. A positive number writes an id that later hrefs can use: 3
                // gives id="id-3".
                int idRef = context.registerSecondPass(value);
                if (idRef < 0)
                    writer.write(" href=\"#id-" + (-idRef) + "\"/>");
                else
                {
                    writer.write(idRef == 0 ? ">" : " id=\"id-" + idRef + "\">");
                    // The serializer is chosen by the runtime class of the value, not by the
                    // declared type. The declared type is still passed on, for example for the
                    // field list of a structure.
                    context.getSerializer(com.ms.vjsharp.lang.ObjectImpl.getClass(value)).serializeSecondPass(writer, type, value, registry, context);
                    writer.write("</" + name + ">");
                }
            }
            if (declared)
                registry.dereferenceNamespace(ns);
        }

        /// <summary>
        /// Nulls are skipped. The serializer's first pass is entered only for classes the context
        /// calls referencable, and only when registerFirstPass returns true.
        /// </summary>
        public static void firstPass(IType type, object value, IEncodingContext context)
        {
            if (value == null)
                return;
            java.lang.Class valueClass = com.ms.vjsharp.lang.ObjectImpl.getClass(value);
            if (context.isReferencable(valueClass) && context.registerFirstPass(value))
                context.getSerializer(valueClass).serializeFirstPass(type, value, context);
        }
    }

    public partial class CallEncoderDecoder
    {
        /// <summary>
        /// The element of the call names the method: its parameters are set up (holders made for
        /// out and in/out parameters) before the parameter elements arrive.
        /// </summary>
        public override void startElement(string uri, string localName, ParserAttributes attributes, IDecodingContext context)
        {
            InterfaceDescriptor descriptor = context.getServiceDescriptor();
            _interface = descriptor.getInterface();
            _wsdlToJavaMethodMap = com.quavanex.catjwsinfra.transport.soap.Utilities.getWsdlToJavaMethodMap(descriptor);
            // The local name of the call element must be a method of the service interface, or a
            // ParserException ends the decoding.
            _method = MethodCodecSupport.findMethod(_interface, localName);
            java.lang.reflect.Method javaMethod = (java.lang.reflect.Method)_wsdlToJavaMethodMap.get(_method);
            _argTypes = javaMethod.getParameterTypes();
            _serializedArgTypes = MethodCodecSupport.serializedTypes(_argTypes);
            _parameters = _method.getParameters();
            _paramNameToIndex = new java.util.HashMap();
            // The array is sized by the reflected method's parameter count, while the loop below
            // runs over the model's parameters. Model parameter i is therefore taken to be
            // reflected parameter i.
            _params = new object[_argTypes.Length];
            for (int i = 0; i < _parameters.size(); i++)
            {
                // The map lets a parameter element be matched to its slot by local name. A
                // duplicated name keeps the last index.
                _paramNameToIndex.put(((IModelElement)_parameters.get(i)).getName().getLocalPart(), new java.lang.Integer(i));
                // Holders are made here regardless of whether an element arrives later. A
                // parameter with no element in the call, such as an out parameter, still reaches
                // the service with a holder to fill.
                if (MethodCodecSupport.HOLDER.isAssignableFrom(_argTypes[i]))
                    _params[i] = _argTypes[i].newInstance();
            }
        }

        /// <summary>Takes the decoded parameter value (or waits for the element an href points to).</summary>
        public override void endSubElement(string uri, string localName, IDecodingContext context)
        {
            // The current object is taken only after the child's class is popped.
            context.popCurrentClass();
            object value = context.getCurrentObject();
            // A child carrying an id is recorded so that a later href to that id can reuse this
            // value.
            if (_globalId != null)
                context.putIdObject(_globalId, value);
            if (_hrefId != null)
            {
                // For an href, the value decoded from the child element is replaced by the object
                // registered under that id.
                value = context.getIdObject(_hrefId);
                if (value == null)
                {
                    // The target has not arrived yet, so nothing is stored now. The callback keeps
                    // the slot index and both classes, so it can store the value into the same
                    // slot once the id is decoded.
                    context.setResolveCallback(_hrefId, new ResolveCallback((IParameter)_parameters.get(_currentIndex), _params, _currentIndex, _argTypes[_currentIndex], _serializedArgTypes[_currentIndex]));
                    return;
                }
            }
            MethodCodecSupport.store(_params, _currentIndex, _argTypes[_currentIndex], _serializedArgTypes[_currentIndex], value);
        }
    }

    public partial class ResponseEncoderDecoder
    {
        /// <summary>
        /// The element "&lt;method&gt;Response" names the method; the Response that the caller put in the
        /// body entries, with the caller's arguments, is filled as the out parameters and the return value arrive.
        /// </summary>
        public override void startElement(string uri, string localName, ParserAttributes attributes, IDecodingContext context)
        {
            InterfaceDescriptor descriptor = context.getServiceDescriptor();
            _interface = descriptor.getInterface();
            _wsdlToJavaMethodMap = com.quavanex.catjwsinfra.transport.soap.Utilities.getWsdlToJavaMethodMap(descriptor);
            // The suffix is dropped only when present: "getObjectsResponse" gives "getObjects",
            // and a name without it is looked up as it stands.
            string name = localName.EndsWith("Response") ? localName.Substring(0, localName.Length - "Response".Length) : localName;
            _method = MethodCodecSupport.findMethod(_interface, name);
            _javaMethod = (java.lang.reflect.Method)_wsdlToJavaMethodMap.get(_method);
            _argTypes = _javaMethod.getParameterTypes();
            _serializedArgTypes = MethodCodecSupport.serializedTypes(_argTypes);
            _parameters = _method.getParameters();
            // The slots are the argument array of the first body entry, which must be a Response.
            // Decoded out values are written into that array, not into a new one.
            _params = ((Response)_entries.get(0)).getParams();
            _paramNameToIndex = new java.util.HashMap();
            for (int i = 0; i < _parameters.size(); i++)
                _paramNameToIndex.put(((IModelElement)_parameters.get(i)).getName().getLocalPart(), new java.lang.Integer(i));
            if (_method.getReturnParameter() != null)
                _paramNameToIndex.put(_method.getReturnParameter().getName().getLocalPart(), new java.lang.Integer(-1));
        }

        public override void endSubElement(string uri, string localName, IDecodingContext context)
        {
            context.popCurrentClass();
            // Index -1 routes the value to _returnParam. Any other index is stored through store,
            // so holder arguments get their value set in place.
            if (_currentIndex == -1)
                _returnParam = context.getCurrentObject();
            else
                MethodCodecSupport.store(_params, _currentIndex, _argTypes[_currentIndex], _serializedArgTypes[_currentIndex], context.getCurrentObject());
        }

        public override void serializeFirstPass(IType type, object value, IEncodingContext context)
        {
            // The return value is walked first, then each parameter whose directions include OUT,
            // which covers in/out ones. These are the same values serializeSecondPass writes.
            IMethod method = _response.getMethod();
            if (method.getReturnParameter() != null)
                MethodCodecSupport.firstPass(method.getReturnParameter().getType(), _response.getReturnParam(), context);
            java.util.List parameters = method.getParameters();
            for (int i = 0; i < parameters.size(); i++)
            {
                IParameter parameter = (IParameter)parameters.get(i);
                if (parameter.getDirections().contains(IParameter.Direction.OUT))
                    MethodCodecSupport.firstPass(parameter.getType(), dereference(_response.getParams()[i], parameter.getDirections()), context);
            }
        }

        /// <summary>
        /// Writes "&lt;method&gt;Response" in the interface namespace, holding the out and in/out
        /// parameters then the return value.
        /// </summary>
        public override void serializeSecondPass(java.io.Writer writer, IType type, object value, NamespaceRegistry registry, IEncodingContext context)
        {
            IMethod method = _response.getMethod();
            string ns = method.getInterface().getName().getNamespaceURI();
            // The method element is prefixed with the registry's prefix for the interface
            // namespace. It is declared on this element only when no enclosing element already
            // references it.
            NamespaceRegistry.Reference methodRef = registry.referenceNamespace(ns);
            string element = methodRef.getPrefix() + ":" + method.getName().getLocalPart() + "Response";
            writer.write("<" + element);
            if (methodRef.getRefCount() == 1)
                writer.write(" xmlns:" + methodRef.getPrefix() + "=\"" + ns + "\"");
            // The XSI namespace is referenced for the span of the response element, so the
            // reference counts of the value elements inside it see it as already referenced.
            NamespaceRegistry.Reference xsiRef = registry.referenceNamespace(Constants.NS_URI_2001_SCHEMA_XSI);
            if (xsiRef.getRefCount() == 1)
                writer.write(" xmlns:" + xsiRef.getPrefix() + "=\"" + Constants.NS_URI_2001_SCHEMA_XSI + "\"");
            writer.write(">");
            java.util.List parameters = method.getParameters();
            // Out and in/out parameters are written in model order, each under its own local name.
            // The return value comes after them.
            for (int i = 0; i < parameters.size(); i++)
            {
                IParameter parameter = (IParameter)parameters.get(i);
                if (parameter.getDirections().contains(IParameter.Direction.OUT))
                    MethodCodecSupport.writeValue(writer, parameter.getName().getLocalPart(), parameter.getType(), dereference(_response.getParams()[i], parameter.getDirections()), registry, context);
            }
            IParameter returned = method.getReturnParameter();
            if (returned != null)
                MethodCodecSupport.writeValue(writer, returned.getName().getLocalPart(), returned.getType(), _response.getReturnParam(), registry, context);
            writer.write("</" + element + ">");
            // Both namespaces are released only after the closing tag, undoing the two references
            // made above.
            registry.dereferenceNamespace(Constants.NS_URI_2001_SCHEMA_XSI);
            registry.dereferenceNamespace(ns);
        }
    }

    public partial class StructureEncoderDecoder
    {
        /// <summary>
        /// A child element is a property of the structure: read through getX/isX, written with
        /// setX; its value is decoded by the codec of the getter's return class.
        /// </summary>
        public override ISaxParser startSubElement(string uri, string localName, ParserAttributes attributes, IDecodingContext context)
        {
            // The structure being filled is on top of the context's array-or-structure stack. Its
            // id, href, getter and setter for the current child are kept there, so nested
            // structures each keep their own.
            StructureContext structContext = (StructureContext)context.peekArrayOrStructureContext();
            java.lang.Class theClass = com.ms.vjsharp.lang.ObjectImpl.getClass(structContext._structureObject);
            // The element's local name is taken as the property name with its case as written:
            // "Name" finds getName or isName.
            structContext._getter = property(theClass, localName);
            if (structContext._getter == null)
                throw new ParserException("Unknown field " + localName + " in " + theClass.getName());
            structContext._returnClass = structContext._getter.getReturnType();
            // The setter must take exactly the getter's return class. Class.getMethod throws when
            // no such public method exists.
            structContext._setter = theClass.getMethod("set" + localName, new java.lang.Class[] { structContext._returnClass });
            structContext._globalId = context.getIdAttribute(attributes);
            structContext._hrefId = context.getHrefAttribute(attributes);
            // The pushed class is popped again in endSubElement, before the value is read.
            context.pushCurrentClass(structContext._returnClass);
            // A structure inside a structure gets a codec of its own: the engine tells a codec that a
            // child ended only when the child has another codec.
            ISaxParser codec = context.getDeserializer(structContext._returnClass);
            return codec == this ? new StructureEncoderDecoder() : codec;
        }

        public override void endSubElement(string uri, string localName, IDecodingContext context)
        {
            // The handling matches the call decoder's endSubElement, except that the value goes
            // through the structure's setter instead of into a parameter slot.
            context.popCurrentClass();
            StructureContext structContext = (StructureContext)context.peekArrayOrStructureContext();
            object value = context.getCurrentObject();
            if (structContext._globalId != null)
                context.putIdObject(structContext._globalId, value);
            if (structContext._hrefId != null)
            {
                value = context.getIdObject(structContext._hrefId);
                if (value == null)
                {
                    // The callback gets the structure context and setter, so the property is set
                    // once the referenced id is decoded.
                    context.setResolveCallback(structContext._hrefId, new ResolveCallback(structContext, structContext._setter));
                    return;
                }
            }
            structContext._setter.invoke(structContext._structureObject, new object[] { value });
        }

        /// <summary>The getter getX or isX of a property X, or null.</summary>
        private static java.lang.reflect.Method property(java.lang.Class theClass, string name)
        {
            // getMethods covers the public methods, inherited ones included. The first method with
            // a matching name and no parameters wins, whether it is the get or the is form.
            java.lang.reflect.Method[] methods = theClass.getMethods();
            for (int i = 0; i < methods.Length; i++)
                if ((methods[i].getName().Equals("get" + name) || methods[i].getName().Equals("is" + name)) && methods[i].getParameterTypes().Length == 0)
                    return methods[i];
            return null;
        }

        public override void serializeFirstPass(IType type, object value, IEncodingContext context)
        {
            // A value whose type is not a structure type is skipped here. serializeSecondPass
            // throws a TransportException for the same case.
            if (!(type is IStructureType))
                return;
            java.util.List fields = ((IStructureType)type).getFields();
            for (int i = 0; i < fields.size(); i++)
            {
                IField field = (IField)fields.get(i);
                // Each field is read through its getter, named from the field's local name, and
                // walked with the field's declared type.
                MethodCodecSupport.firstPass(field.getType(), read(value, field.getName().getLocalPart()), context);
            }
        }

        /// <summary>Writes one element per field of the structure type, in the type's order.</summary>
        public override void serializeSecondPass(java.io.Writer writer, IType type, object value, NamespaceRegistry registry, IEncodingContext context)
        {
            // A value whose type is not a structure type cannot be written field by field, so
            // encoding stops here.
            if (!(type is IStructureType))
                throw new com.quavanex.catjsystem.catjsyhttp.TransportException("No structure type for " + com.ms.vjsharp.lang.ObjectImpl.getClass(value).getName());
            java.util.List fields = ((IStructureType)type).getFields();
            for (int i = 0; i < fields.size(); i++)
            {
                IField field = (IField)fields.get(i);
                string name = field.getName().getLocalPart();
                // Each field becomes a child element named after its local name. writeValue gives
                // it xsi:nil, an href or the nested value.
                MethodCodecSupport.writeValue(writer, name, field.getType(), read(value, name), registry, context);
            }
        }

        private static object read(object structure, string name)
        {
            // property finds the getter from the runtime class of the structure, and it is invoked
            // with no arguments.
            return property(com.ms.vjsharp.lang.ObjectImpl.getClass(structure), name).invoke(structure, new object[0]);
        }
    }
}
