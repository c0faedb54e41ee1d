// Stand-in for the UDDI client library behind com.quavanex.uddims.MsUddiFactory (a UDDI v2 registry client): the
// registry's structures, as 016 (com.quavanex.catjwsinfra.uddi) and 041 call them.
namespace com.quavanex.uddims
{
	using com.quavanex.uddiitf;
	using Vector = java.util.Vector;

	/// <summary>
	/// The fields and get/set pairs the registry's structures share; each structure below is an Entry that shows
	/// the interface of its kind. Fields are not private so that the registry file (binarystream) holds them.
	/// </summary>
	public class Entry
	{
		internal string _text, _lang, _type, _name, _operator = "uddims", _authorizedName, _instanceParams, _overviewURL, _authInfo;
		internal string _businessKey, _serviceKey, _bindingKey, _tModelKey, _keyName, _keyValue, _fromKey, _toKey;
		internal Vector _descriptions = new Vector(), _names = new Vector(), _categoryBag = new Vector(), _identifierBag = new Vector(),
			_discoveryURLs = new Vector(), _businessServices = new Vector(), _bindingTemplates = new Vector(), _items = new Vector();
		internal IAccessPoint _accessPoint;
		internal ITModelInstanceDetail _tModelInstanceDetail;
		internal IHostingRedirector _hostingRedirector;
		internal IInstanceDetail _instanceDetail;
		internal IOverviewDoc _overviewDoc;
		internal IKeyedReference _keyedReference;

		public string getText() => _text;
		public void setText(string text) => _text = text;
		public string getLang() => _lang;
		public void setLang(string lang) => _lang = lang;
		public string getUrlType() => _type;
		public void setUrlType(string type) => _type = type;
		public string getUseType() => _type;
		public void setUseType(string type) => _type = type;
		public string getValue() => _text;
		public void setValue(string value) => _text = value;
		public string getName() => _name;
		public void setName(string name) => _name = name;
		public string getOperator() => _operator;
		public void setOperator(string @operator) => _operator = @operator;
		public string getAuthorizedName() => _authorizedName;
		public void setAuthorizedName(string name) => _authorizedName = name;
		public string getBusinessKey() => _businessKey;
		public void setBusinessKey(string key) => _businessKey = key;
		public string getServiceKey() => _serviceKey;
		public void setServiceKey(string key) => _serviceKey = key;
		public string getBindingKey() => _bindingKey;
		public void setBindingKey(string key) => _bindingKey = key;
		public string getTModelKey() => _tModelKey;
		public void setTModelKey(string key) => _tModelKey = key;
		public string getKeyName() => _keyName;
		public void setKeyName(string name) => _keyName = name;
		public string getKeyValue() => _keyValue;
		public void setKeyValue(string value) => _keyValue = value;
		public string getFromKey() => _fromKey;
		public void setFromKey(string key) => _fromKey = key;
		public string getToKey() => _toKey;
		public void setToKey(string key) => _toKey = key;
		public string getOverviewURL() => _overviewURL;
		public void setOverviewURL(string url) => _overviewURL = url;
		public string getInstanceParams() => _instanceParams;
		public void setInstanceParams(string instanceParams) => _instanceParams = instanceParams;
		public Vector getDescriptions() => _descriptions;
		public void setDescriptions(Vector descriptions) => _descriptions = descriptions ?? new Vector();
		public Vector getNames() => _names;
		public void setNames(Vector names) => _names = names ?? new Vector();
		public Vector getCategoryBag() => _categoryBag;
		public void setCategoryBag(Vector categoryBag) => _categoryBag = categoryBag ?? new Vector();
		public Vector getIdentifierBag() => _identifierBag;
		public void setIdentifierBag(Vector identifierBag) => _identifierBag = identifierBag ?? new Vector();
		public Vector getDiscoveryURLs() => _discoveryURLs;
		public void setDiscoveryURLs(Vector discoveryURLs) => _discoveryURLs = discoveryURLs ?? new Vector();
		public Vector getBusinessServices() => _businessServices;
		public void setBusinessServices(Vector services) => _businessServices = services ?? new Vector();
		public Vector getBindingTemplates() => _bindingTemplates;
		public void setBindingTemplates(Vector templates) => _bindingTemplates = templates ?? new Vector();
		public IAccessPoint getAccessPoint() => _accessPoint;
		public void setAccessPoint(IAccessPoint accessPoint) => _accessPoint = accessPoint;
		public ITModelInstanceDetail getTModelInstanceDetail() => _tModelInstanceDetail;
		public void setTModelInstanceDetail(ITModelInstanceDetail detail) => _tModelInstanceDetail = detail;
		public IHostingRedirector getHostingRedirector() => _hostingRedirector;
		public void setHostingRedirector(IHostingRedirector redirector) => _hostingRedirector = redirector;
		public IInstanceDetail getInstanceDetail() => _instanceDetail;
		public void setInstanceDetail(IInstanceDetail detail) => _instanceDetail = detail;
		public IOverviewDoc getOverviewDoc() => _overviewDoc;
		public void setOverviewDoc(IOverviewDoc overviewDoc) => _overviewDoc = overviewDoc;
		public IKeyedReference getKeyedReference() => _keyedReference;
		public void setKeyedReference(IKeyedReference keyedReference) => _keyedReference = keyedReference;
		public Vector getTModelInstanceInfos() => _items;
		public void setTModelInstanceInfos(Vector infos) => _items = infos ?? new Vector();

		// Answers: the structures found or saved, in _items (services and bindings in their own fields).
		public bool getTruncated() => false;
		public Vector getBusinessEntities() => _items;
		public Vector getBusinessInfos() => _items;
		public Vector getServiceInfos() => _items;
		public Vector getTModels() => _items;
		public Vector getTModelInfos() => _items;
		public Vector getResults() => _items;
		public string getGeneric() => "2.0";
		public string getAuthInfoString() => _authInfo;
	}

	public class Text : Entry, IName, IDescription, IAccessPoint, IDiscoveryURL, IFindQualifier, ICompletionStatus { }
	public class KeyedReference : Entry, IKeyedReference { }
	public class TModel : Entry, ITModel { }
	public class OverviewDoc : Entry, IOverviewDoc { }
	public class BusinessEntity : Entry, IBusinessEntity { }
	public class BusinessService : Entry, IBusinessService { }
	public class BindingTemplate : Entry, IBindingTemplate { }
	public class HostingRedirector : Entry, IHostingRedirector { }
	public class TModelInstanceDetail : Entry, ITModelInstanceDetail { }
	public class TModelInstanceInfo : Entry, ITModelInstanceInfo { }
	public class InstanceDetail : Entry, IInstanceDetail { }
	public class PublisherAssertion : Entry, IPublisherAssertion { }
	public class Answer : Entry, IAuthToken, IBindingDetail, IBusinessDetail, IBusinessList, IServiceDetail, IServiceList, ITModelDetail, ITModelList, IDispositionReport { }

	/// <summary>A line of a find answer: a business, a service or a tModel by name and key.</summary>
	public class Info : IBusinessInfo, IServiceInfo, ITModelInfo
	{
		internal IName _name;
		internal string _businessKey, _serviceKey, _tModelKey;
		internal Vector _serviceInfos = new Vector(), _descriptions = new Vector();

		public IName getName() => _name;
		public string getBusinessKey() => _businessKey;
		public string getServiceKey() => _serviceKey;
		public string getTModelKey() => _tModelKey;
		public Vector getServiceInfos() => _serviceInfos;
		public Vector getDescriptions() => _descriptions;
	}

	/// <summary>A failure the registry reports (unknown key, no authorization).</summary>
	public class RegistryException : UddiException
	{
		private readonly string _message;

		public RegistryException(string message)
		{
			_message = message;
		}

		public override string getMessage() => _message;
	}
}
