// Stand-in for the UDDI client library behind com.quavanex.uddims.MsUddiFactory, which 036's UddiFactory loads by
// name, and for the UDDI v2 registry it talks to: a small registry kept in the file that the inquiry and publish
// URLs name (file: URLs), as 016 (com.quavanex.catjwsinfra.uddi) and 041 call it. Names match
// whole, ignoring case, with % standing for any text; a category bag or tModel bag matches when all its entries
// are found. A new registry file holds the registry's own tModels (uddi-org:types and those of the WSDL mapping).
namespace com.quavanex.uddims
{
	using com.quavanex.uddiitf;
	using Vector = java.util.Vector;

	public class MsUddiFactory : UddiFactory
	{
		public override IUddiProxy createProxy() => new UddiProxy();
		public override IKeyedReference createKeyedReference() => new KeyedReference();
		public override IName createName(string value, string lang) => new Text { _text = value, _lang = lang };
		public override IDescription createDescription(string value, string lang) => new Text { _text = value, _lang = lang };
		public override ITModel createTModel(string name) => new TModel { _name = name };
		public override IOverviewDoc createOverviewDoc() => new OverviewDoc();
		public override IBusinessEntity createBusinessEntity() => new BusinessEntity();
		public override IDiscoveryURL createDiscoveryURL(string text, string useType) => new Text { _text = text, _type = useType };
		public override IBindingTemplate createBindingTemplate() => new BindingTemplate();
		public override IAccessPoint createAccessPoint(string value, string type) => new Text { _text = value, _type = type };
		public override IHostingRedirector createHostingRedirector() => new HostingRedirector();
		public override ITModelInstanceDetail createTModelInstanceDetail() => new TModelInstanceDetail();
		public override ITModelInstanceInfo createTModelInstanceInfo() => new TModelInstanceInfo();
		public override IInstanceDetail createInstanceDetail() => new InstanceDetail();
		public override IFindQualifier createFindQualifier(string value) => new Text { _text = value };

		public override IBusinessService createBusinessService(string name, string businessKey, Vector templates)
		{
			BusinessService service = new BusinessService { _businessKey = businessKey };
			service._names.addElement(createName(name, null));
			service.setBindingTemplates(templates);
			return service;
		}

		public override IPublisherAssertion createPublisherAssertion(string fromKey, string toKey, IKeyedReference keyedReference)
		{
			return new PublisherAssertion { _fromKey = fromKey, _toKey = toKey, _keyedReference = keyedReference };
		}
	}

	/// <summary>The registry's content as kept in its file: the business entities (with their services and bindings) and the tModels.</summary>
	public class Registry
	{
		internal Vector _businesses = new Vector(), _tModels = new Vector();

		private static readonly string[,] Canonical = {
			{ "uddi-org:types", "uuid:c1acf26d-9672-4404-9d70-39b756e62ab4" },
			{ "uddi-org:general_keywords", "uuid:A035A07C-F362-44dd-8F95-E2B134BF43B4" },
			{ "uddi-org:wsdl:types", "uuid:6e090afa-33e5-36eb-81b7-1ca18373f457" },
			{ "uddi-org:xml:namespace", "uuid:d01987d1-ab2e-3013-9be2-2a66eb99d824" },
			{ "uddi-org:xml:localName", "uuid:2ec65201-9109-3919-9bec-c9dbefcaccf6" },
			{ "uddi-org:wsdl:portTypeReference", "uuid:082b0851-25d8-303c-b332-f24a6d53e38e" },
			{ "uddi-org:wsdl:categorization:protocol", "uuid:4dc74177-7806-34d9-aecd-33c57dc3a865" },
			{ "uddi-org:protocol:soap", "uuid:aa254698-93de-3870-8df3-a5c075d64a0e" },
			{ "uddi-org:wsdl:categorization:transport", "uuid:e5c43936-86e4-37bf-8196-1d04b35c0099" },
			{ "uddi-org:http", "uuid:68de9e80-ad09-469d-8a37-088422bfbc36" } };

		/// <summary>The registry in the file, or a new one holding the canonical tModels when there is no file.</summary>
		public static Registry load(string path)
		{
			if (!System.IO.File.Exists(path))
			{
				Registry registry = new Registry();
				for (int i = 0; i < Canonical.GetLength(0); i++)
					registry._tModels.addElement(new TModel { _name = Canonical[i, 0], _tModelKey = Canonical[i, 1] });
				return registry;
			}
			java.io.InputStream input = new java.io.FileInputStream(path);
			try
			{
				return (Registry)new com.quavanex.catjsystem.binarystream.ObjectInputStream(input).readObject();
			}
			finally
			{
				input.close();
			}
		}

		public void save(string path)
		{
			java.io.OutputStream output = new java.io.FileOutputStream(path);
			try
			{
				com.quavanex.catjsystem.binarystream.ObjectOutputStream stream = new com.quavanex.catjsystem.binarystream.ObjectOutputStream(output);
				stream.writeObject(this);
				stream.finish();
			}
			finally
			{
				output.close();
			}
		}
	}

	/// <summary>The client: each call reads the registry file, a publish call writes it back.</summary>
	public class UddiProxy : IUddiProxy
	{
		private const string TOKEN = "uddims:";
		private string _inquiryPath, _publishPath;

		public void setInquiryURL(string url) => _inquiryPath = path(url);
		public void setPublishURL(string url) => _publishPath = path(url);

		private static string path(string url)
		{
			System.Uri uri;
			if (url == null || !System.Uri.TryCreate(url, System.UriKind.Absolute, out uri) || !uri.IsFile)
				throw new java.net.MalformedURLException("The UDDI registry is kept in a file: give a file: URL, not " + url);
			return uri.LocalPath;
		}

		private Registry inquire()
		{
			if (_inquiryPath == null) throw new RegistryException("No inquiry URL");
			return Registry.load(_inquiryPath);
		}

		private Registry publish(string authInfo)
		{
			if (_publishPath == null) throw new RegistryException("No publish URL");
			if (authInfo == null || !authInfo.StartsWith(TOKEN)) throw new RegistryException("Not authorized");
			return Registry.load(_publishPath);
		}

		public IAuthToken getAuthToken(string userid, string cred)
		{
			// This stub gives a token to any non-empty user id with a non-null credential and
			// never checks the credential, as a UDDI registry's get_authToken does; publish only
			// tests the token's uddims: prefix.
			if (string.IsNullOrEmpty(userid) || cred == null) throw new RegistryException("Unknown publisher");
			return new Answer { _authInfo = TOKEN + userid };
		}

		public ITModelList findTModel(string name, Vector categoryBag, Vector identifierBag, Vector findQualifiers, int maxRows)
		{
			// This stub ignores identifierBag and findQualifiers, and it matches names whole, with
			// % as a wildcard. A UDDI v2 registry matches by leading characters unless
			// exactNameMatch is given. An answer cut at maxRows still reports getTruncated as
			// false, where a v2 registry marks it truncated.
			Answer answer = new Answer();
			foreach (TModel tModel in inquire()._tModels.toArray())
				if ((name == null || matches(name, tModel._name)) && contains(tModel._categoryBag, categoryBag) && answer._items.size() < maxRows)
					answer._items.addElement(new Info { _name = new Text { _text = tModel._name }, _tModelKey = tModel._tModelKey });
			return answer;
		}

		public ITModelDetail getTModelDetail(Vector tModelKeyStrings)
		{
			Answer answer = new Answer();
			foreach (TModel tModel in inquire()._tModels.toArray())
				if (tModelKeyStrings.contains(tModel._tModelKey))
					answer._items.addElement(tModel);
			return answer;
		}

		public ITModelDetail saveTModel(string authInfo, Vector tModels)
		{
			Registry registry = publish(authInfo);
			foreach (TModel tModel in tModels.toArray())
				replace(registry._tModels, tModel, tModel._tModelKey = newKey(tModel._tModelKey), e => e._tModelKey);
			registry.save(_publishPath);
			return new Answer { _items = tModels };
		}

		public IDispositionReport deleteTModel(string authInfo, Vector tModelKeyStrings)
		{
			Registry registry = publish(authInfo);
			// The tModel is removed outright here, whereas a UDDI registry only hides a deleted
			// tModel from find_tModel and still returns it from get_tModelDetail.
			remove(registry._tModels, tModelKeyStrings, e => e._tModelKey);
			registry.save(_publishPath);
			return new Answer();
		}

		public IBusinessList findBusiness(Vector names, Vector discoveryURLs, Vector identifierBag, Vector categoryBag, Vector tModelBag, Vector findQualifiers, int maxRows)
		{
			// This stub ignores discoveryURLs, identifierBag, tModelBag and findQualifiers.
			Answer answer = new Answer();
			foreach (BusinessEntity business in inquire()._businesses.toArray())
				if (matches(names, business._names) && contains(business._categoryBag, categoryBag) && answer._items.size() < maxRows)
				{
					Info info = new Info { _name = (IName)first(business._names), _businessKey = business._businessKey, _descriptions = business._descriptions };
					foreach (BusinessService service in business._businessServices.toArray())
						info._serviceInfos.addElement(serviceInfo(service));
					answer._items.addElement(info);
				}
			return answer;
		}

		public IBusinessDetail saveBusiness(string authInfo, Vector businessEntities)
		{
			Registry registry = publish(authInfo);
			foreach (BusinessEntity business in businessEntities.toArray())
			{
				business._businessKey = newKey(business._businessKey);
				foreach (BusinessService service in business._businessServices.toArray())
					keys(service, business._businessKey);
				replace(registry._businesses, business, business._businessKey, e => e._businessKey);
			}
			registry.save(_publishPath);
			return new Answer { _items = businessEntities };
		}

		public IDispositionReport deleteBusiness(string authInfo, Vector businessKeyStrings)
		{
			Registry registry = publish(authInfo);
			remove(registry._businesses, businessKeyStrings, e => e._businessKey);
			registry.save(_publishPath);
			return new Answer();
		}

		public IServiceList findService(string businessKey, Vector names, Vector categoryBag, Vector tModelBag, Vector findQualifiers, int maxRows)
		{
			Answer answer = new Answer();
			foreach (BusinessEntity business in inquire()._businesses.toArray())
				if (businessKey == null || businessKey.Equals(business._businessKey))
					foreach (BusinessService service in business._businessServices.toArray())
						if (matches(names, service._names) && contains(service._categoryBag, categoryBag) && bindsAll(service, tModelBag) && answer._items.size() < maxRows)
							answer._items.addElement(serviceInfo(service));
			return answer;
		}

		public IServiceDetail getServiceDetail(Vector serviceKeyStrings)
		{
			// Keys that are not found are skipped here, as are unknown keys in the delete calls,
			// where a UDDI registry answers E_invalidKeyPassed.
			Answer answer = new Answer();
			foreach (BusinessEntity business in inquire()._businesses.toArray())
				foreach (BusinessService service in business._businessServices.toArray())
					if (serviceKeyStrings.contains(service._serviceKey))
						answer._businessServices.addElement(service);
			return answer;
		}

		public IServiceDetail saveService(string authInfo, Vector businessServices)
		{
			Registry registry = publish(authInfo);
			foreach (BusinessService service in businessServices.toArray())
			{
				BusinessEntity business = (BusinessEntity)find(registry._businesses, service._businessKey, e => e._businessKey);
				if (business == null) throw new RegistryException("Unknown business key " + service._businessKey);
				keys(service, business._businessKey);
				replace(business._businessServices, service, service._serviceKey, e => e._serviceKey);
			}
			registry.save(_publishPath);
			return new Answer { _businessServices = businessServices };
		}

		public IDispositionReport deleteService(string authInfo, Vector serviceKeyStrings)
		{
			Registry registry = publish(authInfo);
			foreach (BusinessEntity business in registry._businesses.toArray())
				remove(business._businessServices, serviceKeyStrings, e => e._serviceKey);
			registry.save(_publishPath);
			return new Answer();
		}

		public IBindingDetail findBinding(Vector findQualifiers, string serviceKey, Vector tModelBag, int maxRows)
		{
			Answer answer = new Answer();
			foreach (BusinessEntity business in inquire()._businesses.toArray())
				foreach (BusinessService service in business._businessServices.toArray())
					if (service._serviceKey.Equals(serviceKey))
						foreach (BindingTemplate binding in service._bindingTemplates.toArray())
							if (bindsAll(binding, tModelBag) && answer._bindingTemplates.size() < maxRows)
								answer._bindingTemplates.addElement(binding);
			return answer;
		}

		public IBindingDetail saveBinding(string authInfo, Vector bindingTemplates)
		{
			Registry registry = publish(authInfo);
			foreach (BindingTemplate binding in bindingTemplates.toArray())
			{
				BusinessService service = null;
				foreach (BusinessEntity business in registry._businesses.toArray())
					service = service ?? (BusinessService)find(business._businessServices, binding._serviceKey, e => e._serviceKey);
				if (service == null) throw new RegistryException("Unknown service key " + binding._serviceKey);
				replace(service._bindingTemplates, binding, binding._bindingKey = newKey(binding._bindingKey), e => e._bindingKey);
			}
			registry.save(_publishPath);
			return new Answer { _bindingTemplates = bindingTemplates };
		}

		/// <summary>Gives a service (and its bindings) their keys, under the business given.</summary>
		private static void keys(BusinessService service, string businessKey)
		{
			service._businessKey = businessKey;
			service._serviceKey = newKey(service._serviceKey);
			foreach (BindingTemplate binding in service._bindingTemplates.toArray())
			{
				binding._serviceKey = service._serviceKey;
				binding._bindingKey = newKey(binding._bindingKey);
			}
		}

		private static Info serviceInfo(BusinessService service)
		{
			return new Info { _name = (IName)first(service._names), _serviceKey = service._serviceKey, _businessKey = service._businessKey };
		}

		private static string newKey(string key) => string.IsNullOrEmpty(key) ? "uuid:" + System.Guid.NewGuid() : key;

		private static object first(Vector v) => v.size() > 0 ? v.elementAt(0) : null;

		private static Entry find(Vector entries, string key, System.Func<Entry, string> keyOf)
		{
			foreach (Entry e in entries.toArray())
				if (key != null && key.Equals(keyOf(e))) return e;
			return null;
		}

		private static void replace(Vector entries, Entry entry, string key, System.Func<Entry, string> keyOf)
		{
			Entry old = find(entries, key, keyOf);
			if (old != null) entries.removeElement(old);
			entries.addElement(entry);
		}

		private static void remove(Vector entries, Vector keys, System.Func<Entry, string> keyOf)
		{
			foreach (Entry e in entries.toArray())
				if (keys.contains(keyOf(e))) entries.removeElement(e);
		}

		/// <summary>A name pattern: whole, ignoring case, % for any text.</summary>
		private static bool matches(string pattern, string name)
		{
			return name != null && System.Text.RegularExpressions.Regex.IsMatch(name,
				"^" + System.Text.RegularExpressions.Regex.Escape(pattern).Replace("%", ".*") + "$", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
		}

		/// <summary>No names asked, or one of the names asked matches one of the names held.</summary>
		private static bool matches(Vector asked, Vector names)
		{
			if (asked == null || asked.size() == 0) return true;
			foreach (IName a in asked.toArray())
				foreach (IName n in names.toArray())
					if (matches(a.getText(), n.getText())) return true;
			return false;
		}

		/// <summary>Each keyed reference asked is in the bag (same tModel key and value).</summary>
		private static bool contains(Vector bag, Vector asked)
		{
			if (asked == null) return true;
			foreach (IKeyedReference a in asked.toArray())
			{
				bool found = false;
				foreach (IKeyedReference r in bag.toArray())
					found |= string.Equals(a.getTModelKey(), r.getTModelKey(), System.StringComparison.OrdinalIgnoreCase) && string.Equals(a.getKeyValue(), r.getKeyValue());
				if (!found) return false;
			}
			return true;
		}

		/// <summary>The binding (or a binding of the service) refers to each tModel key asked.</summary>
		private static bool bindsAll(Entry entry, Vector tModelBag)
		{
			if (tModelBag == null || tModelBag.size() == 0) return true;
			if (entry is BusinessService)
			{
				foreach (BindingTemplate binding in entry._bindingTemplates.toArray())
					if (bindsAll(binding, tModelBag)) return true;
				return false;
			}
			java.util.HashSet held = new java.util.HashSet();
			if (entry._tModelInstanceDetail != null)
				foreach (ITModelInstanceInfo info in entry._tModelInstanceDetail.getTModelInstanceInfos().toArray())
					held.add(info.getTModelKey());
			foreach (object key in tModelBag.toArray())
				if (!held.contains(key)) return false;
			return true;
		}

		/// <summary>
		/// A UDDI v2 registry offers these calls, but in this stub each of them throws a
		/// RuntimeException.
		/// </summary>
		public IRelatedBusinessesList findRelatedBusinesses(string businessKey, IKeyedReference keyedReference, Vector findQualifiers, int maxRows) => throw unsupported();
		public IBindingDetail getBindingDetail(Vector bindingKeyStrings) => throw unsupported();
		public IBusinessDetail getBusinessDetail(Vector businessKeyStrings) => throw unsupported();
		public IDispositionReport deleteBinding(string authInfo, Vector bindingKeyStrings) => throw unsupported();
		public IDispositionReport deletePublisherAssertions(string authInfo, Vector publisherAssertions) => throw unsupported();
		public IDispositionReport discardAuthToken(string authInfo) => throw unsupported();
		public IRegisteredInfo getRegisteredInfo(string authInfo) => throw unsupported();
		public IAssertionStatusReport getAssertionStatusReport(string authInfo, ICompletionStatus completionStatus) => throw unsupported();
		public IDispositionReport addPublisherAssertions(string authInfo, Vector publisherAssertion) => throw unsupported();
		public IPublisherAssertionDetail getPublisherAssertions(string authInfo) => throw unsupported();
		public IPublisherAssertionDetail setPublisherAssertions(string authInfo, Vector publisherAssertion) => throw unsupported();

		private static System.Exception unsupported() => new java.lang.RuntimeException("Not offered by the UDDI stand-in");
	}
}
