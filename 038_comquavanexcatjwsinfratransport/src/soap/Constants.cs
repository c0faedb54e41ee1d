namespace com.quavanex.catjwsinfra.transport.soap
{
/**
 * Define the SOAP specific XML tags and attributes.
 */
public class Constants
{
    /** @exclude XML Namespaces. */
    public const string NS_PRE_XMLNS = "xmlns";
    /// <summary>
    /// Prefixes and URIs below are written into envelopes and matched against incoming ones, so
    /// changing a value changes the wire format.
    /// </summary>
    public const string NS_PRE_SOAP = "soap";
	
    /// <summary>
    /// Fault codes below are built from this prefix, so changing it changes every SOAP-ENV fault
    /// code emitted.
    /// </summary>
    public static readonly string NS_PRE_SOAP_ENV = "soap-env";
	
    /** @exclude */
    public static readonly string NS_PRE_SOAP_ENC = "soap-enc";
	
    /** @exclude */
    public const string NS_PRE_SCHEMA_XSI = "xsi";

    /** @exclude */
    public const string NS_PRE_SCHEMA_XSD = "xsd";

    /** @exclude */
    public const string NS_URI_XMLNS = "http://www.w3.org/2000/xmlns/";

    /** @exclude */
    public const string NS_URI_SOAP_ENV = "http://schemas.xmlsoap.org/soap/envelope/";

    /** @exclude */
    public const string NS_URI_SOAP_ENC = "http://schemas.xmlsoap.org/soap/encoding/";

    /** @exclude */
    public const string NS_URI_2001_SCHEMA_XSI = "http://www.w3.org/2001/XMLSchema-instance";

    /** @exclude */
    public const string NS_URI_2001_SCHEMA_XSD = "http://www.w3.org/2001/XMLSchema";

    /** @exclude */
    public const string NS_URI_CURRENT_SCHEMA_XSI = "http://www.w3.org/2001/XMLSchema-instance";

    /** @exclude */
    public const string NS_URI_CURRENT_SCHEMA_XSD = "http://www.w3.org/2001/XMLSchema";

    /** @exclude */
    public const string NS_URI_XML_SOAP = "http://xml.apache.org/xml-soap";

    /** @exclude HTTP Header values. */
    public const string HEADERVAL_DEFAULT_CHARSET = "iso-8859-1";

    /** @exclude This member is not intended for public use. */
    public const string HEADERVAL_CHARSET_UTF8 = "utf-8";

    /** @exclude This member is not intended for public use. */
    public const string HEADERVAL_CONTENT_TYPE = "text/xml";
    /// <summary>
    /// Evaluated at type initialization from the two constants, giving text/xml; charset="utf-8".
    /// The server sets this on every response.
    /// </summary>
    public static readonly string HEADERVAL_CONTENT_TYPE_UTF8 = HEADERVAL_CONTENT_TYPE + "; charset=\"" + HEADERVAL_CHARSET_UTF8 + "\"";

    /** @exclude This member is not intended for public use. */
    public const string HEADERVAL_CONTENT_BINARY = "application/octetstream";

    /** @exclude This member is not intended for public use. */
    public const string XML_DECL = "<?xml version='1.0' encoding='UTF-8'?>\r\n";

    /** @exclude XML tags. */
    public const string ELEM_ENVELOPE = "Envelope";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_HEADER = "Header";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_BODY = "Body";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT = "Fault";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT_CODE = "Code";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT_CODE_VERSION_MISMATCH = "VersionMismatch";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT_CODE_MUST_UNDERSTAND = "MustUnderstand";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT_CODE_DATA_ENCODING_UNKNOWN = "DataEncodingUnknown";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT_CODE_SENDER = "Sender";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT_CODE_RECEIVER = "Receiver";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT_VALUE = "Value";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT_REASON = "Reason";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT_DETAIL = "Detail";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT_TEXT = "Text";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT_CODE_SOAP11 = "faultcode";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT_STRING_SOAP11 = "faultstring";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT_ACTOR_SOAP11 = "faultactor";

    /** @exclude This member is not intended for public use. */
    public const string ELEM_FAULT_DETAIL_SOAP11 = "detail";

    /** @exclude XML attributes. */
    public const string ATTR_ENCODING_STYLE = "encodingStyle";

    /** @exclude This member is not intended for public use. */
    public const string ATTR_TYPE = "type";

    /** @exclude This member is not intended for public use. */
    public const string ATTR_NULL = "null";

    /** @exclude This member is not intended for public use. */
    public const string ATTR_NIL = "nil";

    /** @exclude This member is not intended for public use. */
    public const string ATTR_ARRAY_TYPE = "arrayType";

    /** @exclude This member is not intended for public use. */
    public const string ATTR_REFERENCE = "href";

    /** @exclude This member is not intended for public use. */
    public const string ATTR_ID = "id";

    /** @exclude XML attribute values. */
    public static string ATTRVAL_TRUE = "true";

    /** @exclude Fault Exception codes. */
    public static string FAULT_CODE_VERSION_MISMATCH = "SOAP-ENV:VersionMismatch";

    /** @exclude This member is not intended for public use. */
    public static string FAULT_CODE_CLIENT = NS_PRE_SOAP_ENV + ":" + ELEM_FAULT_CODE_SENDER;

    /** @exclude This member is not intended for public use. */
    public static string FAULT_CODE_SERVER = NS_PRE_SOAP_ENV + ":" + ELEM_FAULT_CODE_RECEIVER;

    /** @exclude This member is not intended for public use. */
    public static string FAULT_CODE_PROTOCOL = "Protocol";

    /** @exclude This member is not intended for public use. */
    public static string FAULT_CODE_SERVER_BAD_TARGET_OBJECT_URI = FAULT_CODE_SERVER + ":BadTargetObjectURI";

    /** @exclude This member is not intended for public use. */
    public static string ERR_MSG_VERSION_MISMATCH = "Did not find correct envelope namespace. SOAP-ENV must have value \"http://schemas.xmlsoap.org/soap/envelope/\"";

    /** @exclude Info bag key values. */
    public static string BAG_HTTPSERVLET = "server";

    /** @exclude This member is not intended for public use. */
    public static string BAG_HTTPSESSION = "session";

    /** @exclude This member is not intended for public use. */
    public static string BAG_HTTPSERVLETREQUEST = "request";

    /** @exclude This member is not intended for public use. */
    public static string BAG_HTTPSERVLETRESPONSE = "response";

    /** @exclude This member is not intended for public use. */
    public static string BAG_DEPLOYMENTDESCRIPTOR = "deploymentDescriptor";
	
    /** @exclude XML tags.  */
    public const string ELEM_PARAMETER = "Parameter";
	
    /** @exclude This member is not intended for public use. */
    public const string ELEM_RETURN = "return";

    /** @exclude This member is not intended for public use. */
    // Internal use.
    public const string RESPONSE_SUFFIX = "Response";
}
}
