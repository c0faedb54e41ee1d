/*
 * Holds fixed UDDI identifiers as string constants in a class that cannot be instantiated. Most
 * groups pair a tModel name with its tModel key, often followed by a key name and allowed key
 * values for category references. The last entries give the local category tModel names and
 * default business details.
 */
using System;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;

namespace com.quavanex.catjwsinfra.uddi
{
	public sealed class Constants
	{
		/// <summary>
		/// The key values below are alternatives used with the key name "types" under this tModel.
		/// </summary>
		public const String UDDI_TYPES_TMODEL_NAME = "uddi-org:types";
		public const String UDDI_TYPES_TMODELKEY = "uuid:c1acf26d-9672-4404-9d70-39b756e62ab4";
		public const String UDDI_TYPES_KEYNAME = "types";
		public const String UDDI_TYPES_KEYVALUE_CATEGORIZATION = "categorization";
		public const String UDDI_TYPES_KEYVALUE_UNCHECKED = "unchecked";
		public const String UDDI_TYPES_KEYVALUE_WSDLSPEC = "wsdlSpec";

		public const String UDDI_ORG_GENERAL_KEYWORDS_TMODEL_NAME = "uddi-org:general_keywords";
		public const String UDDI_ORG_GENERAL_KEYWORDS_TMODELKEY = "uuid:A035A07C-F362-44dd-8F95-E2B134BF43B4";

		/// <summary>
		/// These values name the kind of WSDL element that an entity is categorized as.
		/// </summary>
		public const String WSDL_ENTITY_TYPE_TMODEL_NAME = "uddi-org:wsdl:types";
		public const String WSDL_ENTITY_TYPE_TMODELKEY = "uuid:6e090afa-33e5-36eb-81b7-1ca18373f457";
		public const String WSDL_ENTITY_TYPE_KEYNAME = "WSDL entity type";
		public const String WSDL_ENTITY_TYPE_PORTTYPE_KEYVALUE = "portType";
		public const String WSDL_ENTITY_TYPE_BINDING_KEYVALUE = "binding";
		public const String WSDL_ENTITY_TYPE_SERVICE_KEYVALUE = "service";

		/// <summary>
		/// The XML namespace and local name tModels each have only a name, a key and a key name;
		/// the value comes from the caller.
		/// </summary>
		public const String XML_NAMESPACE_TMODEL_NAME = "uddi-org:xml:namespace";
		public const String XML_NAMESPACE_TMODELKEY = "uuid:d01987d1-ab2e-3013-9be2-2a66eb99d824";
		public const String XML_NAMESPACE_KEYNAME = "XML namespace";

		public const String XML_LOCAL_NAME_TMODEL_NAME = "uddi-org:xml:localName";
		public const String XML_LOCAL_NAME_TMODELKEY = "uuid:2ec65201-9109-3919-9bec-c9dbefcaccf6";
		public const String XML_LOCAL_NAME_KEYNAME = "XML local name";

		/// <summary>
		/// This reference tModel links an entity to a portType by key name.
		/// </summary>
		public const String WSDL_PORTTYPE_REFERENCE_TMODEL_NAME = "uddi-org:wsdl:portTypeReference";
		public const String WSDL_PORTTYPE_REFERENCE_TMODELKEY = "uuid:082b0851-25d8-303c-b332-f24a6d53e38e";
		public const String WSDL_PORTTYPE_REFERENCE_KEYNAME = "WSDL portType reference";

		/// <summary>
		/// The protocol and transport categorizations each take the key of a specific tModel as
		/// their value, such as the SOAP or HTTP tModels that follow.
		/// </summary>
		public const String PROTOCOL_CATEGORIZATION_TMODEL_NAME = "uddi-org:wsdl:categorization:protocol";
		public const String PROTOCOL_CATEGORIZATION_TMODELKEY = "uuid:4dc74177-7806-34d9-aecd-33c57dc3a865";
		public const String PROTOCOL_CATEGORIZATION_KEYNAME = "protocol";

		public const String SOAP_PROTOCOL_TMODELNAME = "uddi-org:protocol:soap";
		public const String SOAP_PROTOCOL_TMODELKEY = "uuid:aa254698-93de-3870-8df3-a5c075d64a0e";

		public const String TRANSPORT_CATEGORIZATION_TMODEL_NAME = "uddi-org:wsdl:categorization:transport";
		public const String TRANSPORT_CATEGORIZATION_TMODELKEY = "uuid:e5c43936-86e4-37bf-8196-1d04b35c0099";
		public const String TRANSPORT_CATEGORIZATION_KEYNAME = "transport";

		public const String HTTP_TRANSPORT_TMODELNAME = "uddi-org:http";
		public const String HTTP_TRANSPORT_TMODELKEY = "uuid:68de9e80-ad09-469d-8a37-088422bfbc36";

		/// <summary>
		/// These tModels are identified only by name here, since no key is given, unlike the
		/// standard entries above.
		/// </summary>
		public const String DEFAULT_CATEGORY_TMODEL_NAME = "urn:x-tellenix-systemes:entity";
		public const String DEFAULT_CATEGORY_TMODEL_KEYNAME = "Tellenix Systemes entity";
		public const String DEFAULT_CATEGORY_TMODEL_KEYVALUE = "CAA entity";
		public const String WSDL_CATEGORY_TMODEL_NAME = "urn:x-tellenix-systemes:service:wsdl";

		/// <summary>
		/// These defaults give the business entity name and description.
		/// </summary>
		public const String DEFAULT_BUSINESS_NAME = "Tellenix Systemes";
		public const String DEFAULT_BUSINESS_DESCRIPTION = "Provider of CAA web services";

		/// <summary>
		/// Java's clone(): a shallow copy of this object.
		/// </summary>
		[JavaFlags(4227077)]
		[JavaThrownExceptionsAttribute("1;java/lang/CloneNotSupportedException;")]
		public new Object MemberwiseClone()
		{
			ObjectImpl.clone( this );
			return base.MemberwiseClone();
		}

		/// <summary>
		/// Java's toString(): the class name and the hash code in hexadecimal.
		/// </summary>
		[JavaFlags(4227073)]
		public override String ToString()
		{
			return ObjectImpl.jloToString( this );
		}
		/// <summary>
		/// The private constructor stops instances from being created elsewhere, so the members are
		/// used through the class name.
		/// </summary>
		private Constants()
		{
		}
	}
}
