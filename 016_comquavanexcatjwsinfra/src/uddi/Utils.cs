using System;

using com.quavanex.catjsystem;
using com.quavanex.uddiitf;

namespace com.quavanex.catjwsinfra.uddi
{
	/// <summary>
	/// This class is a set of tools dedicated to the CAA UDDI support.
	/// </summary>
	public sealed class Utils
	{
		/// <summary>Private constructor prevents creation of instances</summary>
		private Utils()
		{
		}

		/// <summary>
		/// This method returns the CAATrace, which is common to all classes of the package.
		/// </summary>
		/// <returns>the common CAATrace value</returns>
		public static CATTrace getTrace()
		{
			// Shared by every class in this package. It is never assigned in the code shown, so it
			// may return null.
			return _trace;
		}

		/// <summary>Computes the wsdl:binding name from a given wsdl:portType name.</summary>
		/// <param name="portTypeName">The wsdl:portType name</param>
		/// <returns>The wsdl:binding name</returns>
		/// <exception cref="java.lang.NullPointerException">If the wsdl:portType name value is null</exception>
		public static string getBindingLocalName(string portTypeName)
		{
			// Check values
			if (portTypeName == null)
			{
				// A plain suffix is appended. For example, "Calc" gives "CalcBinding", which must
				// equal the binding name registered for lookup.
				throw new java.lang.NullPointerException ("Unable to compute wsdl:binding name value");
			}

			// Returns the corresponding wsdl:binding name value
			return portTypeName + "Binding";
		}

		/// <summary>Computes the wsdl:service:port name from a given wsdl:service name.</summary>
		/// <param name="serviceName">The wsdl:service name</param>
		/// <returns>The wsdl:service:port name</returns>
		/// <exception cref="java.lang.NullPointerException">If the wsdl:service name value is null</exception>
		public static string getPortLocalName(string serviceName)
		{
			// Check values
			if (serviceName == null)
			{
				// For example, "CalcService" gives "CalcServicePort".
				throw new java.lang.NullPointerException ("Unable to compute wsdl:service:port name value");
			}

			// Returns the corresponding wsdl:service:port name value
			return serviceName + "Port";
		}

		/// <summary>
		/// Get the id suffix from a given declaration file descriptor Id.
		/// </summary>
		/// <param name="id">the specified declaration file descriptor Id</param>
		/// <returns>an id suffix</returns>
		public static string getLocalPartFromId(string id)
		{
			// Check the value
			if(id == null) 
				throw new java.lang.NullPointerException
					("Unable to compute web service interface or implementation name based on descriptor ID");
			
			// Splits on ':' separators and returns last token
			string name = null;
			// Empty tokens are dropped, so "a::b:" gives "b". An empty string or ":::" has no
			// tokens and returns null.
			string[] tokens = id.Split(new char[] { ':' }, StringSplitOptions.RemoveEmptyEntries);
			int i;
			for(i = 0; i < tokens.Length; i++)
				name = tokens[i];
			return name;
		}

		/// <summary>
		/// Get the declaration file descriptor Id framework name from a given 
		/// declaration file descriptor Id.
		/// </summary>
		/// <param name="id">the specified declaration file descriptor Id</param>
		/// <returns>an id suffix</returns>
		public static string getModuleNameFromId(string id)
		{
			// Check the value
			if(id == null) 
				throw new java.lang.NullPointerException
					("Unable to compute web service interface or implementation module name");
			
			// Rebuilds a CATWSFrameworkId first to ease name computation
			id = id.Substring(0, id.LastIndexOf(":"));
			// The last segment was cut off first. For example, "fw:mod:Svc" becomes "fw:mod", and
			// the result is "mod". An ID with no ':' makes LastIndexOf return -1, and Substring
			// then throws.
			string[] tokens = id.Split(new char[] { ':' }, StringSplitOptions.RemoveEmptyEntries);
			string name = null;
			int i;
			for(i = 0; i < tokens.Length; i++)
				name = tokens[i];
			return name;
		}

		/// <summary>
		/// Get the wsdl:documentation xml:lang attribute value from a given 
		/// declaration file descriptor Id framework name.
		/// </summary>
		/// <param name="id">the specified declaration file descriptor Id</param>
		/// <returns>an id suffix</returns>
		public static string getFrameworkNameFromId(string id)
		{
			// Check the value
			if(id == null) 
				throw new java.lang.NullPointerException
					("Unable to compute web service interface or implementation framework name");
			
			// Rebuilds a CATWSFrameworkId first to ease name computation
			id = id.Substring(0, id.LastIndexOf(":"));
			// The method cuts off two segments. For example, "fw:mod:Svc" gives "fw". It needs at
			// least two ':' characters, or Substring throws.
			id = id.Substring(0, id.LastIndexOf(":"));
			string[] tokens = id.Split(new char[] { ':' }, StringSplitOptions.RemoveEmptyEntries);
			string name = null;
			int i;
			for(i = 0; i < tokens.Length; i++)
				name = tokens[i];
			return name;
		}

		/// <summary>Creates a keyedReference for default category tModel.</summary>
		/// <param name="connection">a UDDI connection</param>
		/// <returns>a keyedReference</returns>
		/// <exception cref="UDDIInquiryException">a UDDI inquiry went wrong</exception>
		public static IKeyedReference getDefaultCategoryKeyedReference(Connection connection)
		{
			// Fetch the default category tModel key
			if(connection.getInquiryProxy().getDefaultCategoryInfo() == null)
				throw new UDDIInquiryException("Unable to fetch default category tModel information");
			// The key comes from a second call to the inquiry proxy after the null check.
			string defaultCategoryTModelKey 
				= connection.getInquiryProxy().getDefaultCategoryInfo().getTModelKey();
			UddiFactory factory = connection.getFactory();
			IKeyedReference keyedReference = factory.createKeyedReference();

			// Set the keyedReference
			keyedReference.setKeyName("QuavaNex entity");
			keyedReference.setKeyValue("CAA entity");
			keyedReference.setTModelKey(defaultCategoryTModelKey);
			return keyedReference;
		}

		/// <summary>Returns "WSDL entity type",keyValue,"uuid:6e090afa-33e5-36eb-81b7-1ca18373f457"
		/// as keyedReference.
		/// When passing a null value it throws an exception.
		/// When passing another value than "portType", "binding" or "service" it throws an exception.
		/// </summary>
		/// <param name="connection">a UDDI connection</param>
		/// <param name="keyValue">the specified keyValue value</param>
		/// <returns>the keyedReference</returns>
		/// <exception cref="java.lang.NullPointerException">When passing a null value</exception>
		/// <exception cref="java.lang.IllegalArgumentException">When passing another value than ones above-mentioned</exception>
		public static IKeyedReference getWSDLEntityTypeKeyedReference(Connection connection, string keyValue)
		{
			// Check values
			if(keyValue == null)
				throw new java.lang.NullPointerException("Unable to create WSDL entity type keyedReference");
			// The comparison is exact and case sensitive, so "Service" is rejected.
			if(!keyValue.Equals("portType") && !keyValue.Equals("binding") && 
				!keyValue.Equals("service"))
			{
				// Trace
				TraceUtils.traceInfo(getTrace(), "Key value: " + keyValue);
				throw new java.lang.IllegalArgumentException("Unable to create WSDL entity type keyedReference");
			}

			// Set specific values
			UddiFactory factory = connection.getFactory();
			IKeyedReference keyedReference = factory.createKeyedReference();
			keyedReference.setKeyName("WSDL entity type");
			keyedReference.setKeyValue(keyValue);
			// This fixed tModelKey is kept as is. Only keyValue varies.
			keyedReference.setTModelKey(Constants.WSDL_ENTITY_TYPE_TMODELKEY);
			return keyedReference;
		}

		/// <summary>Returns "XML namespace",portTypeNamespace,"uuid:d01987d1-ab2e-3013-9be2-2a66eb99d824"
		/// as keyedReference.
		/// When passing a null value it throws an exception.
		/// </summary>
		/// <param name="connection">a UDDI connection</param>
		/// <param name="portTypeNamespace">a service name</param>
		/// <returns>the keyedReference</returns>
		/// <exception cref="java.lang.NullPointerException">When passing a null value</exception>
		public static IKeyedReference getXMLNamespaceKeyedReference(Connection connection, string portTypeNamespace)
		{
			// Check values
			if(portTypeNamespace == null)
				throw new java.lang.NullPointerException("Unable to create XML namespace keyedReference");
			
			// Set specific values
			UddiFactory factory = connection.getFactory();
			IKeyedReference keyedReference = factory.createKeyedReference();
			keyedReference.setKeyName("XML namespace");
			keyedReference.setKeyValue(portTypeNamespace);
			keyedReference.setTModelKey(Constants.XML_NAMESPACE_TMODELKEY);
			return keyedReference;
		}

		/// <summary>Returns "WSDL portType reference",portTypeTModelKey,
		/// "uuid:082b0851-25d8-303c-b332-f24a6d53e38e" as keyedReference.
		/// When passing a null value it throws an exception.
		/// </summary>
		/// <param name="connection">a UDDI connection</param>
		/// <param name="portTypeTModelKey">A portType UDDI tModelKey</param>
		/// <returns>the keyedReference</returns>
		/// <exception cref="java.lang.NullPointerException">When passing a null value</exception>
		public static IKeyedReference getWSDLPortTypeKeyedReference(Connection connection, string portTypeTModelKey)
		{
			// Check values
			if(portTypeTModelKey == null)
				throw new java.lang.NullPointerException("Unable to create WSDL portType reference keyedReference");
			
			// Set specific values
			UddiFactory factory = connection.getFactory();
			IKeyedReference keyedReference = factory.createKeyedReference();
			keyedReference.setKeyName("WSDL portType reference");
			keyedReference.setKeyValue(portTypeTModelKey);
			keyedReference.setTModelKey(Constants.WSDL_PORTTYPE_REFERENCE_TMODELKEY);
			return keyedReference;
		}

		/// <summary>Returns "types",keyValue,"uuid:c1acf26d-9672-4404-9d70-39b756e62ab4" as keyedReference.
		/// When passing a null value it throws an exception.
		/// When passing another value than "wsdlSpec", "categorization" or "unchecked" it throws an exception.
		/// </summary>
		/// <param name="connection">a UDDI connection</param>
		/// <param name="keyValue">a specified keyValue value</param>
		/// <returns>the keyedReference</returns>
		/// <exception cref="java.lang.NullPointerException">When passing a null value</exception>
		/// <exception cref="java.lang.IllegalArgumentException">When passing another value than ones above-mentioned</exception>
		public static IKeyedReference getUDDITypesKeyedReference(Connection connection, string keyValue)
		{
			// Check values
			if(keyValue == null)
				throw new java.lang.NullPointerException("Unable to create UDDI types keyedReference");
			// The comparison is exact and case sensitive. Any other value is traced before the
			// exception.
			if(!keyValue.Equals("wsdlSpec") && !keyValue.Equals("categorization") && 
				!keyValue.Equals("unchecked"))
			{
				// Trace
				TraceUtils.traceInfo(getTrace(), "Key value: " + keyValue);
				throw new java.lang.IllegalArgumentException("Unable to create UDDI types keyedReference");
			}
			
			// Set specific values
			UddiFactory factory = connection.getFactory();
			IKeyedReference keyedReference = factory.createKeyedReference();
			keyedReference.setKeyName("types");
			keyedReference.setKeyValue(keyValue);
			keyedReference.setTModelKey(Constants.UDDI_TYPES_TMODELKEY);
			return keyedReference;
		}

		/// <summary>
		/// Returns "protocol","uuid:aa254698-93de-3870-8df3-a5c075d64a0e",
		/// "uuid:4dc74177-7806-34d9-aecd-33c57dc3a865" as keyedReference.
		/// </summary>
		/// <param name="connection">a UDDI connection</param>
		/// <returns>the keyedReference</returns>
		public static IKeyedReference getSoapProtocolKeyedReference(Connection connection)
		{
			// Set specific values
			UddiFactory factory = connection.getFactory();
			IKeyedReference keyedReference = factory.createKeyedReference();
			keyedReference.setKeyName("protocol");
			keyedReference.setKeyValue(Constants.SOAP_PROTOCOL_TMODELKEY);
			keyedReference.setTModelKey(Constants.PROTOCOL_CATEGORIZATION_TMODELKEY);
			return keyedReference;
		}

		/// <summary>
		/// Returns "transport","uuid:68de9e80-ad09-469d-8a37-088422bfbc36",
		/// "uuid:e5c43936-86e4-37bf-8196-1d04b35c0099" as keyedReference.
		/// </summary>
		/// <param name="connection">a UDDI connection</param>
		/// <returns>the keyedReference</returns>
		public static IKeyedReference getHTTPTransportKeyedReference(Connection connection)
		{
			// Set specific values
			UddiFactory factory = connection.getFactory();
			IKeyedReference keyedReference = factory.createKeyedReference();
			keyedReference.setKeyName("transport");
			keyedReference.setKeyValue(Constants.HTTP_TRANSPORT_TMODELKEY);
			keyedReference.setTModelKey(Constants.TRANSPORT_CATEGORIZATION_TMODELKEY);
			return keyedReference;
		}

		/// <summary>Returns "urn:x-quavanex:service:wsdl",serviceId,
		/// "uuid:A035A07C-F362-44dd-8F95-E2B134BF43B4" as keyedReference.
		/// </summary>
		/// <param name="connection">a UDDI connection</param>
		/// <param name="serviceId">a service ID</param>
		/// <returns>the keyedReference</returns>
		/// <exception cref="UDDIPublishException">an error occurred while computing URL</exception>
		public static IKeyedReference getWSDLImplementationDocumentKeyedReference (
			Connection connection, string serviceId)
		{
			// Set specific values
			UddiFactory factory = connection.getFactory();
			IKeyedReference keyedReference = factory.createKeyedReference();
			// Any failure of the URL lookup is traced and turned into a UDDIPublishException. A
			// null serviceId is not checked here.
			try
			{
				string wsdlImplementationDocumentUrl 
					= CATWSDLServlet.getWsdlImplementationDocumentUrl(serviceId);
				keyedReference.setKeyName("urn:x-quavanex:service:wsdl");
				keyedReference.setKeyValue(wsdlImplementationDocumentUrl);
				keyedReference.setTModelKey(Constants.UDDI_ORG_GENERAL_KEYWORDS_TMODELKEY);
				return keyedReference;
			}
			catch (Exception e)
			{
				// Get the exception
				java.lang.Throwable exception = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e);
				TraceUtils.traceException(getTrace(), exception);
				throw new UDDIPublishException ("Unable to compute WSDL implementation document URL");
			}
		}

		/// <summary>Returns "XML local name",localName,
		/// "uuid:2ec65201-9109-3919-9bec-c9dbefcaccf6" as keyedReference.
		/// When passing a null value it throws an exception.
		/// </summary>
		/// <param name="connection">a UDDI connection</param>
		/// <param name="localName">a local name</param>
		/// <returns>the keyedReference</returns>
		/// <exception cref="java.lang.NullPointerException">When passing a null value</exception>
		public static IKeyedReference getXMLLocalNameKeyedReference(Connection connection, string localName)
		{
			// Check values
			if(localName == null)
				throw new java.lang.NullPointerException("Unable to create XML local name keyedReference");
			
			// Set specific values
			UddiFactory factory = connection.getFactory();
			IKeyedReference keyedReference = factory.createKeyedReference();
			keyedReference.setKeyName("XML local name");
			keyedReference.setKeyValue(localName);
			keyedReference.setTModelKey(Constants.XML_LOCAL_NAME_TMODELKEY);
			return keyedReference;
		}

    #region Instance variables
		/// <summary>this component trace</summary>
		private static CATTrace _trace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(Utils));
    #endregion
	}
}
