/*
 * Declares the client-side contract for a UDDI registry, with no implementation of its own. It
 * holds data interfaces for registry entities, reply interfaces for query and publish results,
 * companion classes of string constants, a factory contract and a proxy contract for registry
 * calls. Callers get the shared UddiFactory from getInstance, which loads a concrete subclass by a
 * fixed class name through java.lang.Class reflection. They use its create methods to build entity
 * objects and createProxy to get an IUddiProxy. Entities are filled through get/set pairs, many of
 * them untyped java.util.Vector collections, and passed to the proxy's find, get, save and delete
 * methods, which return the reply interfaces declared here. The com.ms.vjsharp attributes carry
 * Java type details (implemented interfaces, declared exceptions, flags) for the vjsharp runtime.
 */
namespace com.quavanex.uddiitf
{
	using System;

	/// <summary>
	/// Abstract base that restates each IUddiFactory creator as abstract and adds a lazily created
	/// shared instance. A concrete factory must subclass it and keep a public no-argument
	/// constructor, because getInstance creates it through Class.newInstance.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterfaces("1;com/quavanex/uddiitf/IUddiFactory;")]
	public abstract class UddiFactory : IUddiFactory
	{
		/// <summary>
		/// Null until getInstance first succeeds; no code here resets it, so after one success
		/// every later call returns the same object.
		/// </summary>
		private static UddiFactory _instance;

	    public abstract IAccessPoint createAccessPoint(string value, string type);
	    public abstract IBindingTemplate createBindingTemplate();
	    public abstract IBusinessEntity createBusinessEntity();
	    public abstract IBusinessService createBusinessService(string name, string businessKey, java.util.Vector templates);
	    public abstract IDescription createDescription(string value, string lang);
	    public abstract IDiscoveryURL createDiscoveryURL(string text, string useType);
	    public abstract IFindQualifier createFindQualifier(string value);
	    public abstract IHostingRedirector createHostingRedirector();
	    public abstract IInstanceDetail createInstanceDetail();
	    public abstract IKeyedReference createKeyedReference();
	    public abstract IName createName(string value, string lang);
	    public abstract IOverviewDoc createOverviewDoc();
	    public abstract IUddiProxy createProxy();
	    public abstract IPublisherAssertion createPublisherAssertion(string fromKey, string toKey, IKeyedReference keyedReference);
	    public abstract ITModel createTModel(string name);
	    public abstract ITModelInstanceDetail createTModelInstanceDetail();
	    public abstract ITModelInstanceInfo createTModelInstanceInfo();
	    
		/// <summary>
		/// On the first call it loads, instantiates and casts the concrete factory. If any of those
		/// steps throws, the stack trace is printed, _instance stays null and null is returned, and
		/// the next call tries again from scratch. A caller has to check for null before using a
		/// create method.
		/// </summary>
		public static UddiFactory getInstance()
		{
			if (_instance == null)
			{
				try
				{
					java.lang.Class factoryClass;
					// The implementation is named only by this string, so this assembly holds no
					// compile-time reference to it; if that class is absent at runtime, forName
					// throws and the catch below absorbs it.
					factoryClass = java.lang.Class.forName("com.quavanex.uddims.MsUddiFactory");
					// newInstance runs the subclass's public no-argument constructor, and the cast
					// throws if the loaded class does not extend UddiFactory; the same catch
					// handles both.
					_instance = (UddiFactory) factoryClass.newInstance();
				}
				catch (System.Exception e)
				{
                    // Wraps the .NET exception as a java.lang.Throwable so the Java-style
                    // printStackTrace can report it; the failure is printed and not rethrown.
                    java.lang.Throwable throwable = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e);

					throwable.printStackTrace();
				}
			}

			return _instance;
		}

		public UddiFactory()
		{
		}

		/// <summary>
		/// Java-style clone entry point; the attribute lists CloneNotSupportedException as its
		/// declared exception. The object returned is the shallow copy from base.MemberwiseClone,
		/// so any Vector or entity references held by a subclass are shared between the original
		/// and the copy.
		/// </summary>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[com.ms.vjsharp.cor.JavaFlags(4227077)]
		public virtual object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}

		/// <summary>
		/// Produces the Java-style string form from ObjectImpl.jloToString instead of the default
		/// Object.ToString.
		/// </summary>
		[com.ms.vjsharp.cor.JavaFlags(4227073)]
		public override string ToString()
		{
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
	}
	
	/// <summary>
	/// Abstract checked exception that every IUddiProxy method except the two URL setters lists in
	/// its JavaThrownExceptions attribute. Being abstract, it is only thrown as a subclass, so
	/// catching this type covers them all.
	/// </summary>
	public abstract class UddiException : java.lang.Exception
	{
		public UddiException()
		{
		}

        /// <summary>
        /// Same clone pattern as in UddiFactory: a shallow copy from base.MemberwiseClone.
        /// </summary>
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[com.ms.vjsharp.cor.JavaFlags(4227077)]
		public override object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}        
	}
	
	/// <summary>
	/// Address of a binding template as text plus a URL type; createAccessPoint(value, type)
	/// supplies both at once, and the type strings are gathered in IAccessPoint_Fields.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IAccessPoint
	{

		string getUrlType();
		void setUrlType(string urlType);
		string getText();
		void setText(string text);
	}
	/// <summary>
	/// Plain string constants for setUrlType, so a misspelled type is not caught at compile time;
	/// passing IAccessPoint_Fields.HTTPS stores exactly "https".
	/// </summary>
	public class IAccessPoint_Fields
	{
		public const string FAX = "fax";
		public const string FTP = "ftp";
		public const string HTTP = "http";
		public const string HTTPS = "https";
		public const string MAILTO = "mailto";
		public const string PHONE = "phone";
		public const string OTHER = "other";
	}
	
	/// <summary>
	/// One row of an assertion status report: the from and to business keys, the keyed reference,
	/// an IKeysOwned key pair and the completion status.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IAssertionStatusItem
	{
		string getFromKey();
		string getToKey();
		IKeyedReference getKeyReference();
		IKeysOwned getKeysOwned();
		ICompletionStatus getCompletionStatus();
	}

	/// <summary>
	/// Reply of IUddiProxy.getAssertionStatusReport; the items come back in an untyped Vector.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IAssertionStatusReport
	{
		string getOperator();
		java.util.Vector getAssertionStatusItems();
	}

	/// <summary>
	/// Returned by IUddiProxy.getAuthToken. The string from getAuthInfoString is the kind of value
	/// the proxy's authInfo parameters take, and discardAuthToken takes it back when it is no
	/// longer needed.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IAuthToken
	{
		string getAuthInfoString();
		string getOperator();
	}

	/// <summary>
	/// Reply of findBinding, getBindingDetail and saveBinding. getTruncated is the flag the
	/// registry uses to say the list was cut short, for example when more templates matched than
	/// the maxRows passed to findBinding.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IBindingDetail
	{
		string getOperator();
		bool getTruncated();
		java.util.Vector getBindingTemplates();
	}
	
    /// <summary>
    /// createBindingTemplate takes no arguments, so the binding key, service key, descriptions,
    /// access point, hosting redirector and tModel instance detail are all set one by one after
    /// creation.
    /// </summary>
    [com.ms.vjsharp.cor.JavaInterface]
	public interface IBindingTemplate
	{
		string getBindingKey();
		void setBindingKey(string bindingKey);
		string getServiceKey();
		void setServiceKey(string serviceKey);
		java.util.Vector getDescriptions();
		void setDescriptions(java.util.Vector descriptions);
		IAccessPoint getAccessPoint();
		void setAccessPoint(IAccessPoint accessPoint);
		ITModelInstanceDetail getTModelInstanceDetail();
		void setTModelInstanceDetail(ITModelInstanceDetail detail);
		IHostingRedirector getHostingRedirector();
		void setHostingRedirector(IHostingRedirector hostingRedirector);
	}
	
	/// <summary>
	/// Reply of getBusinessDetail and saveBusiness: full entities plus the operator string and
	/// truncation flag that most reply types here share.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IBusinessDetail
	{
		string getOperator();
		bool getTruncated();
		java.util.Vector getBusinessEntities();
	}

	/// <summary>
	/// Full, mutable business record built empty by createBusinessEntity. The Vector setters take
	/// untyped collections, so nothing in this contract checks what their elements are.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IBusinessEntity
	{    
		string getBusinessKey();
		void setBusinessKey(string businessKey);
		string getOperator();
		/// <summary>
		/// The @ prefix lets the C# keyword operator serve as the parameter name.
		/// </summary>
		void setOperator(string @operator);
		java.util.Vector getBusinessServices();
		void setBusinessServices(java.util.Vector businessServices);
		string getAuthorizedName();
		void setAuthorizedName(string authorizedName);
		java.util.Vector getNames();
		void setNames(java.util.Vector names);
		java.util.Vector getDescriptions();
		void setDescriptions(java.util.Vector descriptions);
		java.util.Vector getDiscoveryURLs();
		void setDiscoveryURLs(java.util.Vector discoveryURLs);
		java.util.Vector getCategoryBag();
		void setCategoryBag(java.util.Vector categoryBag);
		java.util.Vector getIdentifierBag();
		void setIdentifierBag(java.util.Vector identifierBag);
	}

	/// <summary>
	/// Read-only summary entry, lighter than IBusinessEntity: a single IName instead of a Vector of
	/// names, plus key, service summaries and descriptions.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IBusinessInfo
	{
		IName getName();
		string getBusinessKey();
		java.util.Vector getServiceInfos();
		java.util.Vector getDescriptions();
	}

	/// <summary>
	/// Reply of findBusiness, with one IBusinessInfo-style summary per match.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IBusinessList
	{
		string getOperator();
		bool getTruncated();
		java.util.Vector getBusinessInfos();
	}
	
	/// <summary>
	/// Mutable service record; createBusinessService(name, businessKey, templates) receives a name,
	/// an owning business key and a Vector of templates, and the remaining fields are set through
	/// these pairs.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IBusinessService
	{
		string getBusinessKey();
		void setBusinessKey(string businessKey);
		string getServiceKey();
		void setServiceKey(string serviceKey);
		java.util.Vector getBindingTemplates();
		void setBindingTemplates(java.util.Vector bindingTemplates);
		java.util.Vector getNames();
		void setNames(java.util.Vector names);
		java.util.Vector getDescriptions();
		void setDescriptions(java.util.Vector descriptions);
		java.util.Vector getCategoryBag();
		void setCategoryBag(java.util.Vector categoryBag);
	}
	
	/// <summary>
	/// Wraps one status string, with expected values listed in ICompletionStatus_Fields;
	/// getAssertionStatusReport takes one to choose which assertions to report.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface ICompletionStatus
	{

		string getText();
		void setText(string text);
	}
	/// <summary>
	/// Status strings for ICompletionStatus.setText; each value is spelled exactly like its
	/// constant name.
	/// </summary>
	public class ICompletionStatus_Fields
	{
		public const string complete = "complete";
		public const string fromKeyIncomplete = "fromKeyIncomplete";
		public const string toKeyIncomplete = "toKeyIncomplete";
	}

	/// <summary>
	/// Text paired with a language code, both filled by createDescription(value, lang);
	/// getDescriptions Vectors appear on most entity and detail types here.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IDescription
	{
		string getText();
		void setText(string text);
		string getLang();
		void setLang(string lang);
	}

	/// <summary>
	/// URL text plus a use type, set together by createDiscoveryURL(text, useType) and kept in
	/// IBusinessEntity's discovery URL Vector.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IDiscoveryURL
	{
		string getText();
		void setText(string text);
		string getUseType();
		void setUseType(string useType);
	}

	/// <summary>
	/// Reply of the four delete calls, deletePublisherAssertions, addPublisherAssertions and
	/// discardAuthToken; getResults holds its IResult entries.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IDispositionReport
	{
		string getGeneric();
		string getOperator();
		java.util.Vector getResults();
	}

    /// <summary>
    /// A single search option wrapped as an object; each find method on IUddiProxy takes a Vector
    /// of these through its findQualifiers parameter.
    /// </summary>
    [com.ms.vjsharp.cor.JavaInterface]
	public interface IFindQualifier
	{

		string getValue();
		void setValue(string value);
	}
	/// <summary>
	/// Option strings for createFindQualifier. Several can go into one findQualifiers Vector, for
	/// example exactNameMatch together with sortByNameAsc.
	/// </summary>
	public class IFindQualifier_Fields
	{
		public const string exactNameMatch = "exactNameMatch";
		public const string caseSensitiveMatch = "caseSensitiveMatch";
		public const string sortByNameAsc = "sortByNameAsc";
		public const string sortByNameDesc = "sortByNameDesc";
		public const string sortByDateAsc = "sortByDateAsc";
		public const string sortByDateDesc = "sortByDateDesc";
		public const string orLikeKeys = "orLikeKeys";
		public const string orAllKeys = "orAllKeys";
		public const string combineCategoryBags = "combineCategoryBags";
		public const string serviceSubset = "serviceSubset";
		public const string andAllKeys = "andAllKeys";
	}

	/// <summary>
	/// Refers a binding template to another binding by its key, attached through
	/// IBindingTemplate.setHostingRedirector.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IHostingRedirector
	{
		string getBindingKey();
		void setBindingKey(string bindingKey);
	}

	/// <summary>
	/// Detail for one tModel instance: descriptions, an overview document and a free-form instance
	/// parameter string.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IInstanceDetail
	{
		java.util.Vector getDescriptions();
		void setDescriptions(java.util.Vector descriptions);
		IOverviewDoc getOverviewDoc();
		void setOverviewDoc(IOverviewDoc overviewDoc);
		string getInstanceParams();
		void setInstanceParams(string instanceParams);
	}

	/// <summary>
	/// Triple of tModel key, key name and key value, used in category and identifier bags and in
	/// publisher assertions. createKeyedReference takes no arguments, so all three are set
	/// afterwards.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IKeyedReference
	{
		string getTModelKey();
		void setTModelKey(string tModelKey);
		string getKeyName();
		void setKeyName(string keyName);
		string getKeyValue();
		void setKeyValue(string keyValue);
	}

	/// <summary>
	/// Read-only from/to key pair returned by IAssertionStatusItem.getKeysOwned.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IKeysOwned
	{
		string getFromKey();
		string getToKey();
	}

	/// <summary>
	/// Name text plus language code, built by createName(value, lang). Summary types such as
	/// IBusinessInfo return one IName, while full entities keep their names in a Vector.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IName
	{
		string getText();
		void setText(string text);
		string getLang();
		void setLang(string lang);
	}

	/// <summary>
	/// Overview URL with descriptions, shared by ITModel and IInstanceDetail and built empty by
	/// createOverviewDoc.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IOverviewDoc
	{
		string getOverviewURL();
		void setOverviewURL(string overviewURL);
		java.util.Vector getDescriptions();
		void setDescriptions(java.util.Vector descriptions);
	}

	/// <summary>
	/// Directed link from one business key to another, qualified by a keyed reference;
	/// createPublisherAssertion sets all three at once.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IPublisherAssertion
	{
		string getFromKey();
		void setFromKey(string fromKey);
		string getToKey();
		void setToKey(string toKey);
		IKeyedReference getKeyedReference();
		void setKeyedReference(IKeyedReference keyedReference);
	}
	
	/// <summary>
	/// Reply of getPublisherAssertions and setPublisherAssertions, carrying the assertions under
	/// the publisher's authorized name.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IPublisherAssertionDetail
	{
		string getAuthorizedName();
		string getOperator();
		java.util.Vector getPublisherAssertions();
	}
	
	/// <summary>
	/// Reply of getRegisteredInfo: the business and tModel summaries tied to the authInfo passed
	/// in, with a truncation flag.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IRegisteredInfo
	{
		string getOperator();
		bool getTruncated();
		java.util.Vector getTModelInfos();
		java.util.Vector getBusinessInfos();
	}

	/// <summary>
	/// One business related to the one given to findRelatedBusinesses, with its shared
	/// relationships.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IRelatedBusinessInfo
	{
		string getBusinessKey();
		java.util.Vector getNames();
		java.util.Vector getDescriptions();
		ISharedRelationships getSharedRelationShips();
	}

	/// <summary>
	/// Reply of findRelatedBusinesses.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IRelatedBusinessesList
	{
		string getOperator();
		bool getTruncated();
		java.util.Vector getRelatedBusinessInfos();
	}

	/// <summary>
	/// One entry of IDispositionReport.getResults: error info, code and number as strings, plus a
	/// key type.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IResult
	{
		
		string getErrInfo();
		string getErrCode();
		string getErrNo();
		string getKeyType();
	}
	/// <summary>
	/// Two groups of strings: four key-type names matching the key kinds used across these
	/// interfaces, and E_ codes. E_success is one of the codes, so getting a code back does not by
	/// itself mean the call failed.
	/// </summary>
	public class IResult_Fields
	{
		public const string bindingKey = "bindingKey";
		public const string businessKey = "businessKey";
		public const string serviceKey = "serviceKey";
		public const string tModelKey = "tModelKey";
		public const string E_assertionNotFound = "E_assertionNotFound";
		public const string E_authTokenExpired = "E_authTokenExpired";
		public const string E_authTokenRequired = "E_authTokenRequired";
		public const string E_accountLimitExceeded = "E_accountLimitExceeded";
		public const string E_busy = "E_busy";
		public const string E_categorizationNotAllowed = "E_categorizationNotAllowed";
		public const string E_fatalError = "E_fatalError";
		public const string E_invalidKeyPassed = "E_invalidKeyPassed";
		public const string E_invalidProjection = "E_invalidProjection";
		public const string E_invalidCategory = "E_invalidCategory";
		public const string E_invalidCompletionStatus = "E_invalidCompletionStatus";
		public const string E_invalidURLPassed = "E_invalidURLPassed";
		public const string E_invalidValue = "E_invalidValue";
		public const string E_keyRetired = "E_keyRetired";
		public const string E_languageError = "E_languageError";
		public const string E_messageTooLarge = "E_messageTooLarge";
		public const string E_nameTooLong = "E_nameTooLong";
		public const string E_operatorMismatch = "E_operatorMismatch";
		public const string E_publisherCancelled = "E_publisherCancelled";
		public const string E_requestDenied = "E_requestDenied";
		public const string E_requestTimeout = "E_requestTimeout";
		public const string E_secretUnknown = "E_secretUnknown";
		public const string E_success = "E_success";
		public const string E_tooManyOptions = "E_tooManyOptions";
		public const string E_transferAborted = "E_transferAborted";
		public const string E_unrecognizedVersion = "E_unrecognizedVersion";
		public const string E_unknownUser = "E_unknownUser";
		public const string E_unsupported = "E_unsupported";
		public const string E_unvalidatable = "E_unvalidatable";
		public const string E_userMismatch = "E_userMismatch";
		public const string E_valueNotAllowed = "E_valueNotAllowed";
	}

	/// <summary>
	/// Reply of getServiceDetail and saveService.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IServiceDetail
	{
		string getOperator();
		bool getTruncated();
		java.util.Vector getBusinessServices();
	}

	/// <summary>
	/// Read-only service summary: one name plus the service key and the owning business key.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IServiceInfo
	{
		IName getName();
		string getServiceKey();
		string getBusinessKey();
	}

	/// <summary>
	/// Reply of findService.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IServiceList
	{
		string getOperator();
		bool getTruncated();
		java.util.Vector getServiceInfos();
	}
	
	/// <summary>
	/// Direction string plus keyed references describing how two related businesses are linked.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface ISharedRelationships
	{

		string getDirection();
		java.util.Vector getKeyReferences();
	}
	/// <summary>
	/// The two direction strings returned by getDirection.
	/// </summary>
	public class ISharedRelationships_Fields
	{
		public const string fromKey = "fromKey";
		public const string toKey = "toKey";
	}

	/// <summary>
	/// Mutable tModel record. Unlike IBusinessEntity, its name is one string instead of a Vector,
	/// and createTModel(name) supplies it at creation.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface ITModel
	{
		string getTModelKey();
		void setTModelKey(string tModelKey);
		string getOperator();
		void setOperator(string @operator);
		string getAuthorizedName();
		void setAuthorizedName(string authorizedName);
		string getName();
		void setName(string name);
		java.util.Vector getDescriptions();
		void setDescriptions(java.util.Vector descriptions);
		java.util.Vector getCategoryBag();
		void setCategoryBag(java.util.Vector categoryBag);
		java.util.Vector getIdentifierBag();
		void setIdentifierBag(java.util.Vector identifierBag);
		IOverviewDoc getOverviewDoc();
		void setOverviewDoc(IOverviewDoc overviewDoc);
	}

	/// <summary>
	/// Reply of getTModelDetail and saveTModel.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface ITModelDetail
	{
		string getOperator();
		bool getTruncated();
		java.util.Vector getTModels();
	}

	/// <summary>
	/// Read-only tModel summary listed by ITModelList and IRegisteredInfo.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface ITModelInfo
	{
		IName getName();
		string getTModelKey();
	}

	/// <summary>
	/// Container for the tModel instance infos that IBindingTemplate.setTModelInstanceDetail
	/// attaches.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface ITModelInstanceDetail
	{
		java.util.Vector getTModelInstanceInfos();
		void setTModelInstanceInfos(java.util.Vector tModelInstanceInfos);
	}

	/// <summary>
	/// Points a binding at one tModel by key, optionally with descriptions and an IInstanceDetail.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface ITModelInstanceInfo
	{
		java.util.Vector getDescriptions();
		void setDescriptions(java.util.Vector descriptions);
		IInstanceDetail getInstanceDetail();
		void setInstanceDetail(IInstanceDetail instanceDetail);
		string getTModelKey();
		void setTModelKey(string tModelKey);
	}

	/// <summary>
	/// Reply of findTModel.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface ITModelList
	{
		string getOperator();
		bool getTruncated();
		java.util.Vector getTModelInfos();
	}

	/// <summary>
	/// Has no members; its constants live in IUddiConstants_Fields.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IUddiConstants
	{
	}
	/// <summary>
	/// Setting names rather than setting values: keys for the inquiry and publish URLs, for remote
	/// and publisher credentials and for proxy configuration. No code in this document reads them.
	/// </summary>
	public class IUddiConstants_Fields
	{
		public const string CATUDDI_INQUIRYURL = "CATUDDIInquiryURL";
		public const string CATUDDI_PUBLISHURL = "CATUDDIPublishURL";
		public const string CATSETTING_UDDI_REPOSITORY = "UDDIRegistry";
		public const string CATSETTING_UDDI_REMOTE_USERNAME = "CATUDDIRemoteUsr";
		public const string CATSETTING_UDDI_REMOTE_PASSWORD = "CATUDDIRemotePwd";
		public const string CATSETTING_UDDI_PUBLISHER_USERNAME = "CATUDDIPublisherUsr";
		public const string CATSETTING_UDDI_PUBLISHER_PASSWORD = "CATUDDIPublisherPwd";
		public const string CATSETTING_PROXY_REPOSITORY = "ProxyConfig";
		public const string CATSETTING_PROXY_USERNAME = "ProxyUsername";
		public const string CATSETTING_PROXY_PASSWORD = "ProxyPassword";
	}
		
	/// <summary>
	/// Creation contract that UddiFactory restates. The creators without parameters return objects
	/// to be filled through setters, while the others receive some fields up front.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IUddiFactory
	{
		IUddiProxy createProxy();
		IKeyedReference createKeyedReference();
		IName createName(string value, string lang);
		IDescription createDescription(string value, string lang);
		ITModel createTModel(string name);
		IOverviewDoc createOverviewDoc();
		IBusinessEntity createBusinessEntity();
    	IDiscoveryURL createDiscoveryURL(string text, string useType);
		IBusinessService createBusinessService(string name, string businessKey, java.util.Vector templates);
		IBindingTemplate createBindingTemplate();
		IAccessPoint createAccessPoint(string value, string type);
		IHostingRedirector createHostingRedirector();
		ITModelInstanceDetail createTModelInstanceDetail();
		ITModelInstanceInfo createTModelInstanceInfo();
		IInstanceDetail createInstanceDetail();
		IPublisherAssertion createPublisherAssertion(string fromKey, string toKey, IKeyedReference keyedReference);
		IFindQualifier createFindQualifier(string value);
	}	

	/// <summary>
	/// Client contract for registry calls. Find methods take search criteria as Vectors plus a
	/// maxRows limit, and get*Detail methods look entries up by Vectors of key strings. Save,
	/// delete, assertion and registered-info calls take an authInfo string as their first argument.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IUddiProxy
	{
		/// <summary>
		/// Declared to throw MalformedURLException when the string is not a well-formed URL; it and
		/// setPublishURL are the only methods here not declared with UddiException.
		/// </summary>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/net/MalformedURLException;")]
		void setInquiryURL(string url);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/net/MalformedURLException;")]
		void setPublishURL(string url);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IBindingDetail findBinding(java.util.Vector findQualifiers, string serviceKey, java.util.Vector tModelBag, int maxRows);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IBusinessList findBusiness(java.util.Vector names, java.util.Vector discoveryURLs, java.util.Vector identifierBag, java.util.Vector categoryBag, java.util.Vector tModelBag, java.util.Vector findQualifiers, int maxRows);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IRelatedBusinessesList findRelatedBusinesses(string businessKey, IKeyedReference keyedReference, java.util.Vector findQualifiers, int maxRows);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IServiceList findService(string businessKey, java.util.Vector names, java.util.Vector categoryBag, java.util.Vector tModelBag, java.util.Vector findQualifiers, int maxRows);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		ITModelList findTModel(string name, java.util.Vector categoryBag, java.util.Vector identifierBag, java.util.Vector findQualifiers, int maxRows);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IBindingDetail getBindingDetail(java.util.Vector bindingKeyStrings);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IBusinessDetail getBusinessDetail(java.util.Vector businessKeyStrings);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IServiceDetail getServiceDetail(java.util.Vector serviceKeyStrings);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		ITModelDetail getTModelDetail(java.util.Vector tModelKeyStrings);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IDispositionReport deleteBinding(string authInfo, java.util.Vector bindingKeyStrings);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IDispositionReport deleteBusiness(string authInfo, java.util.Vector businessKeyStrings);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IDispositionReport deleteService(string authInfo, java.util.Vector serviceKeyStrings);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IDispositionReport deleteTModel(string authInfo, java.util.Vector tModelKeyStrings);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IDispositionReport deletePublisherAssertions(string authInfo, java.util.Vector publisherAssertions);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IDispositionReport discardAuthToken(string authInfo);

		/// <summary>
		/// Exchanges a user id and credential for the token whose authInfo string the publish-side
		/// calls here take.
		/// </summary>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IAuthToken getAuthToken(string userid, string cred);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IRegisteredInfo getRegisteredInfo(string authInfo);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IBindingDetail saveBinding(string authInfo, java.util.Vector bindingTemplates);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IBusinessDetail saveBusiness(string authInfo, java.util.Vector businessEntities);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IServiceDetail saveService(string authInfo, java.util.Vector businessServices);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		ITModelDetail saveTModel(string authInfo, java.util.Vector tModels);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IAssertionStatusReport getAssertionStatusReport(string authInfo, ICompletionStatus completionStatus);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IDispositionReport addPublisherAssertions(string authInfo, java.util.Vector publisherAssertion);

		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IPublisherAssertionDetail getPublisherAssertions(string authInfo);

		/// <summary>
		/// Takes the same Vector shape as addPublisherAssertions but returns the resulting
		/// assertion detail rather than a disposition report.
		/// </summary>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/uddiitf/UddiException;")]
		IPublisherAssertionDetail setPublisherAssertions(string authInfo, java.util.Vector publisherAssertion);
	}
}
