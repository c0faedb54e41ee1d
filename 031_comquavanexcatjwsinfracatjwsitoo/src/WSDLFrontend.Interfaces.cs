using System.Web.Services.Description;
using System.Xml;
using com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl;
using com.quavanex.catjwsinfra.catjwsitools.model;
using global::java.util;
using javax.xml.@namespace;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.wsdl
{
    public partial class WSDLFrontend
    {
        /// <summary>
        /// Reads the options of WSDLFrontendSpec: "-mapping" ({namespace URI}java.package.name, one
        /// value or a list), "-user" and "-password".
        /// </summary>
        public override void setOptions(Map options)
        {
            Iterator it = options.entrySet().iterator();
            while (it.hasNext())
            {
                Map.Entry entry = (Map.Entry)it.next();
                string key = (string)entry.getKey();
                if (key.Equals(WSDLFrontendSpec.MAPPING_OPTION))
                {
                    List mappings;
                    if (entry.getValue() is string)
                    {
                        mappings = new ArrayList();
                        mappings.add(entry.getValue());
                    }
                    else
                        mappings = (List)entry.getValue();
                    for (int i = 0; i < mappings.size(); i++)
                    {
                        string mapping = (string)mappings.get(i);
                        int close = mapping.IndexOf('}');
                        if (!mapping.StartsWith("{") || close < 0)
                            throw new FrontendException("WSDLFrontend error: invalid mapping " + mapping + ", {namespace URI}java.package.name expected");
                        _namespacePackageMap.put(mapping.Substring(1, close - 1), mapping.Substring(close + 1));
                    }
                }
                else if (key.Equals(WSDLFrontendSpec.USER_OPTION))
                    _user = (string)entry.getValue();
                else if (key.Equals(WSDLFrontendSpec.PASSWORD_OPTION))
                    _password = (string)entry.getValue();
            }
        }

        /// <summary>
        /// Builds the interface of a port type. Each operation becomes a method: its SOAP action and
        /// style come from the SOAP binding of the operation (document when none says otherwise); its
        /// parameters from the parts of the input and output messages, a part with an element being
        /// a document/literal wrapper whose children are the parameters. A name found in both
        /// messages is an in/out parameter, one found in the output only is the return value if it
        /// is the only such name or is called "return", otherwise an out parameter; in/out and out
        /// parameters carry their holder class as "java.type".
        /// </summary>
        private IInterface processInterface(PortType portType)
        {
            ServiceDescription description = portType.ServiceDescription;
            List methods = new ArrayList();
            for (int o = 0; o < portType.Operations.Count; o++)
            {
                Operation operation = portType.Operations[o];
                string soapAction = "";
                IMethod.Style style = IMethod.Style.DOCUMENT;
                OperationBinding opBinding = getOperationBinding(new XmlQualifiedName(operation.Name, description.TargetNamespace), description);
                if (opBinding != null)
                {
                    SoapBinding binding = (SoapBinding)opBinding.Binding.Extensions.Find(typeof(SoapBinding));
                    if (binding != null && binding.Style != SoapBindingStyle.Default)
                        style = IMethod.Style.valueOf(styleToString(binding.Style));
                    SoapOperationBinding soapOperation = (SoapOperationBinding)opBinding.Extensions.Find(typeof(SoapOperationBinding));
                    if (soapOperation != null)
                    {
                        soapAction = soapOperation.SoapAction;
                        if (soapOperation.Style != SoapBindingStyle.Default)
                            style = IMethod.Style.valueOf(styleToString(soapOperation.Style));
                    }
                }
                List inputs = describeParts(operation, INPUT_KIND);
                List outputs = describeParts(operation, OUTPUT_KIND);
                Set inNames = new HashSet();
                for (int i = 0; i < inputs.size(); i++)
                    inNames.add(((WSDLFactory.ParameterDescription)inputs.get(i)).getName());
                List outOnly = new ArrayList();
                for (int i = 0; i < outputs.size(); i++)
                    if (!inNames.contains(((WSDLFactory.ParameterDescription)outputs.get(i)).getName()))
                        outOnly.add(outputs.get(i));
                WSDLFactory.ParameterDescription returned = null;
                for (int i = 0; i < outOnly.size(); i++)
                    if ("return".Equals(((WSDLFactory.ParameterDescription)outOnly.get(i)).getName()) || outOnly.size() == 1)
                        returned = (WSDLFactory.ParameterDescription)outOnly.get(i);

                List parameters = new ArrayList();
                for (int i = 0; i < inputs.size(); i++)
                {
                    WSDLFactory.ParameterDescription desc = (WSDLFactory.ParameterDescription)inputs.get(i);
                    bool inOut = false;
                    for (int j = 0; j < outputs.size(); j++)
                        inOut |= ((WSDLFactory.ParameterDescription)outputs.get(j)).getName().Equals(desc.getName());
                    parameters.add(createParameter(desc, inOut ? new IParameter.Direction[] { IParameter.Direction.IN, IParameter.Direction.OUT } : new IParameter.Direction[] { IParameter.Direction.IN }));
                }
                for (int i = 0; i < outOnly.size(); i++)
                    if (outOnly.get(i) != returned)
                        parameters.add(createParameter((WSDLFactory.ParameterDescription)outOnly.get(i), new IParameter.Direction[] { IParameter.Direction.OUT }));
                IParameter returnParameter = null;
                if (returned != null)
                {
                    Set dirs = new HashSet();
                    dirs.add(IParameter.Direction.OUT);
                    returnParameter = _factory.createParameter(_factory.createType(returned.getType()), returned.getDescription(), null, new QName("retval"), dirs);
                }
                methods.add(_factory.createMethod(new QName(operation.Name), documentation(operation), null, parameters, returnParameter, soapAction, style));
            }
            return _factory.createInterface(new QName(description.TargetNamespace, portType.Name), documentation(portType), null, methods, caaLevel(portType));
        }

        private static string documentation(DocumentableItem item)
        {
            return item.DocumentationElement == null ? item.Documentation : toDescription(new XmlNode[] { item.DocumentationElement });
        }

        /// <summary>The CAA2Level attribute of the port type ("L0", "L1"); internal when absent.</summary>
        private static int caaLevel(PortType portType)
        {
            XmlAttribute[] attributes = portType.ExtensibleAttributes;
            for (int i = 0; attributes != null && i < attributes.Length; i++)
                if (attributes[i].LocalName == IModelElement_Fields.CAA_TAG)
                    return attributes[i].Value.IndexOf("L0") >= 0 ? IModelElement_Fields.CAA_L0 : attributes[i].Value.IndexOf("L1") >= 0 ? IModelElement_Fields.CAA_L1 : IModelElement_Fields.CAA_INTERNAL;
            return IModelElement_Fields.CAA_INTERNAL;
        }

        /// <summary>Parameter descriptions of the input or output message: wrapper children or the parts themselves.</summary>
        private List describeParts(Operation operation, int kind)
        {
            List result = new ArrayList();
            MessagePartCollection parts = getPartsForMessage(operation, kind);
            for (int i = 0; parts != null && i < parts.Count; i++)
            {
                MessagePart part = parts[i];
                if (part.Element != null && !part.Element.IsEmpty)
                {
                    List wrapped = _factory.processDocumentLiteralWrappedPart(XmlQualifiedNameToQName(part.Element));
                    for (int j = 0; j < wrapped.size(); j++)
                        result.add(wrapped.get(j));
                }
                else
                    result.add(new WSDLFactory.ParameterDescription(part.Name, XmlQualifiedNameToQName(part.Type), part.Documentation));
            }
            return result;
        }

        private IParameter createParameter(WSDLFactory.ParameterDescription desc, IParameter.Direction[] directions)
        {
            Set dirs = new HashSet();
            foreach (IParameter.Direction d in directions)
                dirs.add(d);
            IParameter parameter = _factory.createParameter(_factory.createType(desc.getType()), desc.getDescription(), null, new QName(desc.getName()), dirs);
            if (dirs.contains(IParameter.Direction.OUT))
            {
                string holder = (string)_qnameToHolderMap.get(desc.getType());
                if (holder == null)
                    holder = _factory.xsdToJava(desc.getType()) + "Holder";
                parameter.addExtension(IModelExtension_Fields.JAVA_TYPE_EXTENSION, new JavaType(holder, "null", parameter));
            }
            return parameter;
        }
    }
}
