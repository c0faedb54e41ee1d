namespace com.quavanex.catjwsinfra.catjwsitools.model
{
/// <summary> Constants used for XML namespaces
/// </summary>
public class Namespaces
{
    /// <summary> XSD URI.</summary>
    public const System.String SCHEMA_URI = "http://www.w3.org/2001/XMLSchema";
    
    /// <summary> XSI URI.</summary>
    public const System.String SCHEMAINSTANCE_URI = "http://www.w3.org/2001/XMLSchema-instance";
    
    /// <summary> CATJWSInfra URI.</summary>
    public const System.String CATJWSINFRA_URI = "urn:com:quavanex:CATJWSInfra";
    
    /// <summary> CATJWSDescriptors URI.</summary>
    public const System.String DESCRIPTOR_URI = "urn:com:quavanex:CATJWSDescriptors";
    
    /// <summary> WS-I URI.</summary>
    public const System.String WSI_URI = "http://ws-i.org/schemas/conformanceClaim/";
    
    /// <summary> SOAP URI.</summary>
    public const System.String SOAP_URI = "http://schemas.xmlsoap.org/wsdl/soap/";
    
    /// <summary> SOAP HTTP URI.</summary>
    public const System.String SOAPHTTP_URI = "http://schemas.xmlsoap.org/soap/http";
    
    /// <summary> WSDL URI.</summary>
    public const System.String WSDL_URI = "http://schemas.xmlsoap.org/wsdl/";
    
    /// <summary> WSDLSOAP URI.</summary>
    public const System.String WSDLSOAP_URI = "http://schemas.xmlsoap.org/wsdl/soap/";
    
    /// <summary> xmlns URI.</summary>
    public const System.String NS_URI = "http://www.w3.org/2000/xmlns/";
    
    /// <summary> conformance key.</summary>
    public const System.String WSI_CONFORMANCE_KEY = "http://ws-i.org/profiles/basic/1.0";
    
    /// <summary> Generate the Namespace to use for a XSD schema.
    /// The Namespace generated is of the following form : "urn:com:quavanex:frameworkName"
    /// </summary>
    /// <param name="frameworkName">
    /// name of the framework
    /// </param>
    /// <returns> the namespace.
    /// </returns>
    public static System.String getXsdNamespace(System.String frameworkName)
    {
        // The name is concatenated as given with no escaping or validation. For example, "Foo"
        // gives "urn:com:quavanex:Foo", and null gives "urn:com:quavanex:null".
        return "urn:com:quavanex:" + frameworkName;
    }
    
    /// <summary> Generate the Namespace to use for a WSDL file.
    /// The Namespace generated is of the following form : "urn:com:quavanex:frameworkName:moduleName:elementName"
    /// </summary>
    /// <param name="frameworkName">
    /// name of the framework
    /// </param>
    /// <param name="moduleName">
    /// string
    /// </param>
    /// <param name="elementName">
    /// string
    /// </param>
    /// <returns> the namespace.
    /// </returns>
    public static System.String getWsdlNamespace(System.String frameworkName, System.String moduleName, System.String elementName)
    {
        // The parts are joined with ':' and not escaped, so a colon inside any part cannot be told
        // apart from a separator. For example, ("F","M","E") gives "urn:com:quavanex:F:M:E".
        return "urn:com:quavanex:" + frameworkName + ":" + moduleName + ":" + elementName;
    }
    
    public Namespaces()
    {
    }
    
    [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
    [com.ms.vjsharp.cor.JavaFlags(4227077)]
    public virtual object MemberwiseClone()
    {
        // Runs the runtime's cloneability check first. Namespaces does not implement Cloneable, so
        // the clone is refused.
        com.ms.vjsharp.lang.ObjectImpl.clone(this);
        return base.MemberwiseClone();
    }
    
    [com.ms.vjsharp.cor.JavaFlags(4227073)]
    public override string ToString()
    {
        return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
    }
}
}
