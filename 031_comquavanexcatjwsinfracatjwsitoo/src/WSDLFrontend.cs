using System;
using System.Collections.Generic;
using System.Text;

using com.quavanex.catjwsinfra.catjwsitools.frontend;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.catjwsitools;

using System.Web.Services.Description;
using System.Xml.Serialization;

using System.Xml;
using System.Xml.Schema;
using com.quavanex.catjsystem;
using com.ms.vjsharp.lang;
using global::java.util;
using javax.xml.@namespace;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.wsdl
{ using XmlElement = System.Xml.XmlElement;
  public partial class WSDLFrontend : FrontendBase
{
    /// <summary>
    /// Useful to detect wrong behaviour
    /// </summary>
    public static readonly CATTrace _trace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(WSDLFrontend));
    /// <summary>
    /// Constant argument for getPartsForMessage
    /// </summary>
    private const int INPUT_KIND = 0;
    /// <summary>
    /// Constant argument for getPartsForMessage
    /// </summary>
    private const int OUTPUT_KIND = 1;
    /// <summary>
    /// The factory for getting Type instances
    /// </summary>

    public WSDLFactory _factory;
    /// <summary>
    /// Holds a declaration namespace to java package name mapping
    /// </summary>

    public Map _namespacePackageMap;
    /// <summary>
    /// Used to organize which <DataType QName, Holder Fully qualified className> association
    /// No need to use a QName as a key : it is enought to check the string as the prefix are normalized
    /// </summary>

    public Map _qnameToHolderMap;
    /// <summary>
    /// Authentication name for HTTP protected connections
    /// </summary>	

    public string _user;
    /// <summary>
    /// Authentication password for HTTP protected connections
    /// </summary>
    public string _password;

    public WSDLFrontend(FrontendSpec spec) : base(spec)
    {
        // The namespace to packages mappings
        _namespacePackageMap = new HashMap();
    }

    /* (non-Javadoc)
	 * @see com.quavanex.catjwsinfra.catjwsitools.frontend.FrontendBase#parse(java.lang.String[])
	 */

    public override IModel parse(String[] inputs)
    {
        // Collects one interface per port type across all inputs; the set ignores duplicates that
        // compare equal.
        Set interfaceCollection = new HashSet();
        // init the QName to Holder mapping
        _qnameToHolderMap = new HashMap();
        // Rebuilt on every parse call so a reused frontend starts from the same built-in
        // type-to-holder associations.
        _qnameToHolderMap.put(IType_Fields.BOOLEAN_QNAME, "com.quavanex.catjwsinfra.catjwsitype.BooleanHolder");
        _qnameToHolderMap.put(IType_Fields.BYTE_QNAME, "com.quavanex.catjwsinfra.catjwsitype.ByteHolder");
        _qnameToHolderMap.put(IType_Fields.SHORT_QNAME, "com.quavanex.catjwsinfra.catjwsitype.ShortHolder");
        _qnameToHolderMap.put(IType_Fields.INT_QNAME, "com.quavanex.catjwsinfra.catjwsitype.IntHolder");
        _qnameToHolderMap.put(IType_Fields.LONG_QNAME, "com.quavanex.catjwsinfra.catjwsitype.LongHolder");
        _qnameToHolderMap.put(IType_Fields.FLOAT_QNAME, "com.quavanex.catjwsinfra.catjwsitype.FloatHolder");
        _qnameToHolderMap.put(IType_Fields.DOUBLE_QNAME, "com.quavanex.catjwsinfra.catjwsitype.DoubleHolder");
        _qnameToHolderMap.put(IType_Fields.STRING_QNAME, "com.quavanex.catjwsinfra.catjwsitype.StringHolder");
        _qnameToHolderMap.put(IType_Fields.DATETYPE_QNAME, "com.quavanex.catjwsinfra.catjwsitype.GregorianCalendarHolder");
        _qnameToHolderMap.put(IArrayType_Fields.BOOLEANARRAY_QNAME, "com.quavanex.catjwsinfra.catjwsitype.BooleanArrayHolder");
        _qnameToHolderMap.put(IArrayType_Fields.BYTEARRAY_QNAME, "com.quavanex.catjwsinfra.catjwsitype.ByteArrayHolder");
        _qnameToHolderMap.put(IArrayType_Fields.SHORTARRAY_QNAME, "com.quavanex.catjwsinfra.catjwsitype.ShortArrayHolder");
        _qnameToHolderMap.put(IArrayType_Fields.INTARRAY_QNAME, "com.quavanex.catjwsinfra.catjwsitype.IntArrayHolder");
        _qnameToHolderMap.put(IArrayType_Fields.LONGARRAY_QNAME, "com.quavanex.catjwsinfra.catjwsitype.LongArrayHolder");
        _qnameToHolderMap.put(IArrayType_Fields.FLOATARRAY_QNAME, "com.quavanex.catjwsinfra.catjwsitype.FloatArrayHolder");
        _qnameToHolderMap.put(IArrayType_Fields.DOUBLEARRAY_QNAME, "com.quavanex.catjwsinfra.catjwsitype.DoubleArrayHolder");
        _qnameToHolderMap.put(IArrayType_Fields.STRINGARRAY_QNAME, "com.quavanex.catjwsinfra.catjwsitype.StringArrayHolder");
        _qnameToHolderMap.put(IArrayType_Fields.DATETIMEARRAY_QNAME, "com.quavanex.catjwsinfra.catjwsitype.GregorianCalendarArrayHolder");
        _qnameToHolderMap.put(IReplicaType_Fields.UNTYPED_QNAME, "com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder");

        // Holds the documentation of the last input processed; earlier inputs' documentation is
        // overwritten.
        String description = null;

        for (int i = 0; i < inputs.Length; i++)
        {
            String path = inputs[i];
            try
            {
                // Each input is loaded into a DOM first so conformance-claim elements can be
                // removed before the service description reader sees them.
                XmlDocument doc = new XmlDocument();
                XmlTextReader reader = new XmlTextReader(path);
                // With no resolver, external entities and DTD references in the input are not
                // fetched while loading.
                reader.XmlResolver = null;
                doc.Load(reader);

                // Remove ws-i Conformance Claim to avoid error during parsing
                XmlNodeList conformancesClaimNodes = doc.GetElementsByTagName("*", "http://ws-i.org/schemas/conformanceClaim/");
                // Matches are copied into a list first because removing nodes while walking the
                // live node list would skip entries.
                System.Collections.IEnumerator enumerator = conformancesClaimNodes.GetEnumerator();
                List conformsClaimNodeList = new ArrayList();
                while (enumerator.MoveNext())
                {
                    XmlElement cur = (XmlElement)enumerator.Current;
                    conformsClaimNodeList.add(cur);
                }
                for (int c = 0, l = conformsClaimNodeList.size(); c < l; c++)
                {
                    XmlElement nodeToRemove = (XmlElement)conformsClaimNodeList.get(c);
                    nodeToRemove.ParentNode.RemoveChild(nodeToRemove);
                }

                // Reads from the edited DOM, not the file, so the removed claim elements never
                // reach the parser.
                ServiceDescription serviceDesc = ServiceDescription.Read(new XmlNodeReader(doc));

                // Relative schema imports and includes are resolved against the input path.
                Map types = processTypes(serviceDesc, new System.Uri(new System.Uri(System.Environment.CurrentDirectory + System.IO.Path.DirectorySeparatorChar), path));

                // Replaced for every input, so the final model is built by the factory of the last
                // input, which only knows that input's types. With an empty inputs array this
                // stays null and the createModel call below throws.
                _factory = new WSDLFactory(types, _namespacePackageMap);

                // Document level documentation
                description = serviceDesc.Documentation;

                // Transform each operation into a Java Method
                PortTypeCollection ptc = serviceDesc.PortTypes;
                for (int j = 0, k = ptc.Count; j < k; j++)
                    interfaceCollection.add(processInterface(ptc[j]));
            }
            catch (Exception e)
            {
                // Any failure, including a missing file or malformed XML, aborts the whole parse;
                // later inputs are not processed.
                throw new MsFrontendException("Error while processing " + inputs[i], e);
            }
        }

        // The model name is a fixed placeholder and is the same for every parse.
        return _factory.createModel(new QName("Default model"), description, null, interfaceCollection);
    }

    /// <summary>
    /// Use the XSD library to resolve the types
    /// </summary>
    /// <param name="description">Describe the entire webservice</param>
    /// <returns>A map{QName, XmlSchemaType} that contain all recursively compiled xsd</returns>
    private Map processTypes(ServiceDescription description, System.Uri baseUri)
    {
        // use a QName as a key because object are compiled across all the XmlSchema, and not a peer XmlSchema
        Map types = new HashMap();

        // Every compiled schema's types and elements go into one map keyed by namespace and local
        // name.
        Types typeC = description.Types;
        XmlSchemas schemas = typeC.Schemas;
        for (int i = 0, j = schemas.Count; i < j; i++)
        {
            XmlSchema schema = schemas[i];
            // Compiled with the resolver so imported schemas are loaded; validation problems are
            // only traced and do not stop processing.
            schema.Compile(new ValidationEventHandler(XmlValidationEvent), new SchemaResolver(baseUri));
            System.Console.WriteLine(schema.IsCompiled);
		
            // Get all definition in this XmlSchema as a Dictionary<XmlQualifiedName, XmlSchemaType>
            XmlSchemaObjectTable schemaTypes = schema.SchemaTypes;
            // SchemaTypes holds the compiled named types, including those pulled in from imported
            // schemas.
            System.Collections.IDictionaryEnumerator enumerator = schemaTypes.GetEnumerator();
            while (enumerator.MoveNext())
            {
                System.Collections.DictionaryEntry entry = enumerator.Entry;
                XmlQualifiedName qname = (XmlQualifiedName) entry.Key;
                // Remove predefined data-types definition
                if (!qname.Namespace.StartsWith("urn:com:quavanex:plmdataset" + ':', StringComparison.Ordinal))
                {
                    XmlSchemaType type = (XmlSchemaType) entry.Value;
			
                    // We don't use the outer namespaces
                    types.put(XmlQualifiedNameToQName(qname), type);
                    if (_trace.isActivated())
                        _trace.println("Detected type: " + qname + " defined by:\n" + type);
                }
            }

            // Get all element in this XmlSchema as a Dictionary<XmlQualifiedName, XmlSchemaType>
            XmlSchemaObjectTable elements = schema.Elements;
            // Elements share the map with types, so an element with the same namespace and name as
            // a type replaces that type's entry.
            enumerator = elements.GetEnumerator();
            while (enumerator.MoveNext())
            {
                System.Collections.DictionaryEntry entry = enumerator.Entry;
                XmlQualifiedName qname = (XmlQualifiedName) entry.Key;
                // Remove predefined data-types definition
                if (!qname.Namespace.StartsWith("urn:com:quavanex:plmdataset" + ':', StringComparison.Ordinal))
                {
                    // possibly namespace prefix cannot be used as a key
                    XmlSchemaElement elem = (XmlSchemaElement) entry.Value;
                    // We don't use the outer namespaces
                    types.put(XmlQualifiedNameToQName(qname), elem);
                    if (_trace.isActivated())
                        _trace.println("Detected element: " + qname + " defined by:\n" + elem);
                }
            }
        }

        return types;
    }

    /// <summary>
    /// Events by the XmlSchmea compiler
    /// </summary>
    /// <param name="sender">Unused</param>
    /// <param name="e">the validation event, traced when tracing is active</param>
    public virtual void XmlValidationEvent(Object sender, ValidationEventArgs e)
    {
        // Errors and warnings alike are only traced, so a schema with errors still yields whatever
        // compiled.
        if (_trace.isActivated())
            _trace.println("XmlValidationEvent: " + e);
    }

    /// <summary>
    /// Used for the method parameters
    /// </summary>
    /// <param name="operation"></param>
    /// <param name="operationKind"></param>
    /// <returns></returns>
    private Map getPartNamesForMessage(Operation operation, int operationKind)
    {
        Map map = new HashMap();
        // The parts come back null when there is no matching message, and the map is then empty.
        MessagePartCollection mpc = getPartsForMessage(operation, operationKind);
        if (mpc != null)
        {
            for (int i = 0, j = mpc.Count; i < j; i++)
            {
                MessagePart part = mpc[i];
                // Keyed by part name, so a later part with a duplicate name replaces an earlier
                // one.
                map.put(part.Name ,part);
            }
        }
        return map;
    }

    /// <summary>
    /// Returns all the parts of the input or output message of an operation
    /// </summary>
    /// <param name="operation">the operation of which to get the parts</param>
    /// <param name="operationKind">INPUT_KIND or OUTPUT_KIND</param>
    /// <returns>all the parts of the requested message of the operation</returns>
    private MessagePartCollection getPartsForMessage(Operation operation, int operationKind)
    {
        MessagePartCollection content = null;
        if (operation != null)
        {
            OperationMessageCollection omc = operation.Messages;
            // Only the first input or output message counts; any further messages of the same kind
            // are ignored.
            for (int i = 0, j = omc.Count; i < j; i++)
            {
                OperationMessage message = omc[i];
                // Return the first one
                if ((operationKind == INPUT_KIND && message is OperationInput) ||
                    (operationKind == OUTPUT_KIND && message is OperationOutput))
                {
                    // A message name that resolves to nothing returns null here, and reading Parts
                    // then throws.
                    Message msg = getMessage(message.Message, operation.PortType.ServiceDescription);
                    content = msg.Parts;
                    break;
                }
            }
        }
        return content;
    }

    public static QName XmlQualifiedNameToQName(XmlQualifiedName name)
    {
        return (name != null) ? new QName(name.Namespace, name.Name) : null;
    }

    /// <summary>
    /// Returns a message definition by it's name
    /// </summary>
    /// <param name="qname">the message name</param>
    /// <param name="description">the definition in which to find the named message</param>
    /// <returns>the message definition</returns>
    private static Message getMessage(XmlQualifiedName qname, ServiceDescription description)
    {
        // Matches on the local name only; the namespace of the qualified name is ignored.
        String name = qname.Name;
        MessageCollection mc = description.Messages;
        for (int i = 0, j = mc.Count; i < j; i++)
        {
            Message msg = mc[i];
            if (msg.Name.Equals(name))
                return msg;
        }
        return null;
    }

    /// <summary>
    /// Returns a binding defintion by it's name
    /// </summary>
    /// <param name="qname">the binding name</param>
    /// <param name="description">the definition in which to find the named binding</param>
    /// <returns>the binding definition</returns>
    private static OperationBinding getOperationBinding(XmlQualifiedName qname, ServiceDescription description)
    {
        // Searches all bindings and returns the first operation binding with this local name,
        // whichever binding it belongs to.
        String name = qname.Name;
        BindingCollection bc = description.Bindings;
        for (int i = 0, j = bc.Count; i < j; i++)
        {
            Binding binding = bc[i];
            OperationBindingCollection obc = binding.Operations;
            for (int k = 0, l = obc.Count; k < l; k++)
            {
                OperationBinding opBinding = obc[k];
                if (opBinding.Name.Equals(name))
                    return opBinding;
            }
        }
        return null;
    }

    private static PortType getPortType(XmlQualifiedName qname, ServiceDescription description)
    {
        // Matches on local name only; the first port type with that name wins.
        String name = qname.Name;
        PortTypeCollection ptc = description.PortTypes;
        for (int i = 0, j = ptc.Count; i < j; i++)
        {
            PortType portType = ptc[i];
            if (portType.Name.Equals(name))
                return portType;
        }
        return null;
    }

    private static String styleToString(SoapBindingStyle style)
    {
        if (System.Enum.Equals(style, (SoapBindingStyle.Document)))
            return "document";
        else if (System.Enum.Equals(style, (SoapBindingStyle.Rpc)))
            return "rpc";
        // Any style other than document or rpc, including the default, maps to "default".
        return "default";
    }

    /// <summary>
    /// Transform a XmlNode into a single String
    /// </summary>
    /// <param name="documentations">the XmlNode array containining the description description</param>
    /// <returns></returns>
    public static String toDescription(XmlNode[] documentations)
    {
        // Operation documentation
        StringBuilder sb = new StringBuilder();
        if (documentations != null)
        {
            // Keep it simple : flatten the DOM description to a string
            List nodes = new ArrayList();
            for (int i = 0; i < documentations.Length; i++)
                nodes.add(documentations[i]);
            // Walks the nodes breadth-first, so text from nested elements comes after the text of
            // their parents. For example "a<b>x</b>c" gives "a c x".
            while (nodes.size() > 0)
            {
                XmlNode node = (XmlNode) nodes.remove(0);
                // Only keeps the text node values
                if (System.Enum.Equals(node.NodeType, (XmlNodeType.Text)))
                {
                    XmlText text = (XmlText) node;
                    String textValue = text.Data;
                    // Splitting on whitespace collapses runs of spaces and line breaks into single
                    // spaces. Adjacent text nodes are joined with no separator between them.
                    StringTokenizer st = new StringTokenizer(textValue);
                    while (st.hasMoreTokens())
                    {
                        sb.Append(st.nextToken());
                        if (st.hasMoreTokens())
                            // Add spaces between textual tokens			
                            sb.Append(" ");
                    }
                }
                XmlNodeList cNodes = node.ChildNodes;
                for (int i = 0, j = cNodes.Count; i < j; i++)
                    nodes.add(cNodes.Item(i));
            }
        }
        return sb.ToString();
    }

    /* (non-Javadoc)
	 * @see java.lang.Object#clone()
	 */

    public override Object MemberwiseClone()
    {
        // Runs the J# runtime clone hook before the shallow copy is made.
        ObjectImpl.clone(this);
        return base.MemberwiseClone();
    }

    public override string ToString()
    {
        return ObjectImpl.jloToString(this);
    }

}
}
