namespace com.quavanex.catjwsinfra.uddi
{
/// <summary>
/// Adapts registry inquiry results into catjwsinfra model objects. It holds one connection and
/// caches the default category and the business entity between calls.
/// </summary>
public sealed class Inquiry {
    /**
     * Cached data extracted when we get default category elements.
     */
    private com.quavanex.catjwsinfra.uddi.model.BusinessEntityInfo _cachedBusinessEntityInfo = null;
    /// <summary>
    /// Null until the first successful lookup, and again after clearCachedData.
    /// </summary>
    private com.quavanex.catjwsinfra.uddi.model.CategoryTModelInfo _cachedDefaultCategoryTModelInfo = null;
    /**
     * Inquiry constructor.
     * @param connection Connexion The connection to the UDDI registry, not null.
     */
    public Inquiry(Connection connection) {
        // The connection is stored without a check. A null connection only fails later, when an
        // inquiry uses it.
        _connection = connection;
    }
    /**
     * Clear inquiry cached values.
     */
    public void clearCachedData() {
        // Both caches are dropped together, so the next getters query the registry again, for
        // example after the connection target changes.
        _cachedBusinessEntityInfo = null;
        _cachedDefaultCategoryTModelInfo = null;
    }
    /**
     * Retrieves the CATIA default category name and key.
     * A category represents a service namespace for a CATIA postable interface (build item).
     * @return the detailled default category description.
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public com.quavanex.catjwsinfra.uddi.model.CategoryTModelInfo getDefaultCategoryInfo() {
        // Lazy cache. The registry is queried only while the cached value is null. A lookup that
        // found nothing leaves it null, so the next call queries again. clearCachedData forces a
        // refetch.
        if (_cachedDefaultCategoryTModelInfo == null) {
            // Retrieve tModel detail
            com.quavanex.uddiitf.ITModelInfo tModelInfo = TModelInquiry.findDefaultCategoryTModelInfo(_connection);
            // Adapt to catjwsinfra.
            if (tModelInfo != null) {
                _cachedDefaultCategoryTModelInfo = new com.quavanex.catjwsinfra.uddi.model.CategoryTModelInfo();
                _cachedDefaultCategoryTModelInfo.setTModelKey(tModelInfo.getTModelKey());
                // The name element may be absent. In that case the model keeps a null name instead
                // of failing.
                string name = tModelInfo.getName() == null ? null : tModelInfo.getName().getText();
                _cachedDefaultCategoryTModelInfo.setTModelName(name);
            }
            else
                _cachedDefaultCategoryTModelInfo = null;
        }
        // May be null when the registry has no default category tModel.
        return _cachedDefaultCategoryTModelInfo;
    }
    /**
     * Retrieves the CATIA default business entity.
     * @return the detailled default business entity description.
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public com.quavanex.catjwsinfra.uddi.model.BusinessEntityInfo getBusinessEntityInfo() {
        // Same lazy caching as the default category. A null result is never cached, so a missing
        // business is looked up again on every call.
        if (_cachedBusinessEntityInfo == null) {
            // Retrieve business detail
            com.quavanex.uddiitf.IBusinessInfo businessInfo = BusinessInquiry.findBusiness(_connection);
            // Adapt to catjwsinfra.
            if (businessInfo != null) {
                _cachedBusinessEntityInfo = new com.quavanex.catjwsinfra.uddi.model.BusinessEntityInfo();
                _cachedBusinessEntityInfo.setBusinessKey(businessInfo.getBusinessKey());
                // A missing name element gives a null business name.
                string bizName = businessInfo.getName() == null ? null : businessInfo.getName().getText();
                _cachedBusinessEntityInfo.setBusinessName(bizName);
                // Only the first description is kept. If the list is empty, the description stays
                // unset.
                if (businessInfo.getDescriptions().size() > 0) {
                    com.quavanex.uddiitf.IDescription desc = (com.quavanex.uddiitf.IDescription)businessInfo.getDescriptions().elementAt(0);
                    _cachedBusinessEntityInfo.setDescription(desc.getText());
                }
            }
            else
                _cachedBusinessEntityInfo = null;
        }
        // May be null when no business is found.
        return _cachedBusinessEntityInfo;
    }
    /**
     * Retrieves CATIA UDDI peratinent portType tModel keys.
     * See CATIA UDDI documentation for finding the list of all tModel keys.
     * @return a Vector containing the list of matching portType tModel keys.
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public java.util.Vector getPortTypeTModelKeys() {
        // Retrieve tModel list
        java.util.Vector tModelInfos = InterfaceInquiry.findPortTypeTModels(_connection);
        // Adapt to catjwsinfra.
        java.util.Vector tModelKeys = new java.util.Vector(tModelInfos.size());
        // Only the keys are kept. The output preserves the registry order and is sized to match,
        // and an empty result gives an empty Vector.
        for (int i=0; i<tModelInfos.size(); i++) {
            com.quavanex.uddiitf.ITModelInfo tModelInfo = (com.quavanex.uddiitf.ITModelInfo)tModelInfos.elementAt(i);
            tModelKeys.addElement(tModelInfo.getTModelKey());
        }
        // The Vector holds key strings only.
        return tModelKeys;
    }
    /**
     * Retrieves UDDI tModel key associated with something having the specified name.
     * The inquiry is done using categories.
     * See CATIA UDDI documentation for finding the list of all tModel keys.
     * @param portTypeLocalName The name of the portType tModel to retrieve, not null.
     * @return the associated tModel key. null is returned when not found.
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public string getPortTypeTModelKey(string portTypeLocalName) {
        // Preconditions
        if (portTypeLocalName == null)
            throw new java.lang.NullPointerException("Missing required portType tModel name parameter");

        // Retrieve tModel list
        com.quavanex.uddiitf.ITModelInfo tModelInfo = InterfaceInquiry.findPortTypeTModel(_connection, portTypeLocalName);

        // Adapt to catjwsinfra.
        return tModelInfo == null ? null : tModelInfo.getTModelKey();
    }
    /**
     * Retrieves CATIA UDDI portType tModels peratinent informations.
     * See CATIA UDDI documentation for finding the list of portType tModels.
     * @return the list of PortType tModel details.<br>
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public java.util.Vector getPortTypeTModelInfos() {
        // Retrieve tModel list
        java.util.Vector tModels = InterfaceInquiry.getPortTypeTModelDetails(_connection);
        // Adapt to catjwsinfra.
        java.util.Vector tModelInfos = new java.util.Vector(tModels.size());
        // Builds one PortTypeTModelInfo per returned tModel, keeping the registry order.
        for (int i=0; i<tModels.size(); i++) {
            com.quavanex.uddiitf.ITModel tModel = (com.quavanex.uddiitf.ITModel)tModels.elementAt(i);
            com.quavanex.catjwsinfra.uddi.model.PortTypeTModelInfo tModelInfo = new com.quavanex.catjwsinfra.uddi.model.PortTypeTModelInfo();
            tModelInfo.setTModelKey(tModel.getTModelKey());
            tModelInfo.setTModelName(tModel.getName());
            // A missing overview document gives a null overview URL instead of an exception.
            string overviewUrl = tModel.getOverviewDoc() == null ? null : tModel.getOverviewDoc().getOverviewURL();
            tModelInfo.setWsdlItfOverviewUrl(overviewUrl);
            // Targets namespace
            java.util.Vector categories = tModel.getCategoryBag();
            for (int j=0; j<categories.size(); j++) {
                com.quavanex.uddiitf.IKeyedReference keyedReference = (com.quavanex.uddiitf.IKeyedReference)categories.elementAt(j);
                // Only category entries whose key name is exactly "XML namespace" set the target
                // namespace. If several match, the last one wins. If none match, it stays unset.
                if ( "XML namespace".Equals(keyedReference.getKeyName()) )
                    tModelInfo.setWsdlItfTargetNamespace(keyedReference.getKeyValue());
            }

            tModelInfos.addElement(tModelInfo);
        }
        // Each element is a PortTypeTModelInfo.
        return tModelInfos;
    }
    /**
     * Retrieves CATIA UDDI peratinent portType tModel informations.
     * See CATIA UDDI documentation for finding the list of portType(s) tModel.
     * @param portTypeTModelKey The tModel key of the portType to retrieve, not null.
     * @return the portType tModel detail.
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public com.quavanex.catjwsinfra.uddi.model.PortTypeTModelInfo getPortTypeTModelInfo(string portTypeTModelKey) {
        // Preconditions
        if (portTypeTModelKey == null)
            throw new java.lang.NullPointerException("Missing required portType tModelKey parameter");

        // Retrieve portType tModel.
        com.quavanex.uddiitf.ITModel tModel = InterfaceInquiry.getPortTypeTModelDetail(_connection, portTypeTModelKey);
        // Adapt to catjwsinfra.
        com.quavanex.catjwsinfra.uddi.model.PortTypeTModelInfo tModelInfo = null;

        // An unknown key gives a null result, not an exception.
        if (tModel != null)
        {
            tModelInfo = new com.quavanex.catjwsinfra.uddi.model.PortTypeTModelInfo();
            tModelInfo.setTModelKey(tModel.getTModelKey());
            tModelInfo.setTModelName(tModel.getName());
            string overviewUrl = tModel.getOverviewDoc() == null ? null : tModel.getOverviewDoc().getOverviewURL();
            tModelInfo.setWsdlItfOverviewUrl(overviewUrl);
            // Targets namespace
            java.util.Vector categories = tModel.getCategoryBag();
            for (int j=0; j<categories.size(); j++) {
                com.quavanex.uddiitf.IKeyedReference keyedReference = (com.quavanex.uddiitf.IKeyedReference)categories.elementAt(j);
                // Same namespace rule as the list variant: an exact key-name match, with the last
                // match kept.
                if ( "XML namespace".Equals(keyedReference.getKeyName()) )
                    tModelInfo.setWsdlItfTargetNamespace(keyedReference.getKeyValue());
            }
        }

        // Null when the key is not found.
        return tModelInfo;
    }
    /**
     * Retrieves CATIA UDDI bindingTemplate tModel keys.
     * See CATIA UDDI documentation for finding the list of all binding tModel keys.
     * @return a Vector containing the list of matching binding tModel keys.
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public java.util.Vector getBindingTModelKeys() {
        // Retrieve tModel list
        java.util.Vector tModelInfos = InterfaceInquiry.findBindingTModels(_connection);
        // Adapt to catjwsinfra.
        java.util.Vector tModelKeys = new java.util.Vector(tModelInfos.size());
        // Keys are copied in registry order. No registry entries give an empty Vector.
        for (int i=0; i<tModelInfos.size(); i++) {
            com.quavanex.uddiitf.ITModelInfo tModelInfo = (com.quavanex.uddiitf.ITModelInfo)tModelInfos.elementAt(i);
            tModelKeys.addElement(tModelInfo.getTModelKey());
        }
        // The Vector holds key strings only.
        return tModelKeys;
    }
    /**
     * Retrieves UDDI tModel key associated with a WSDL binding having the specified name.
     * The inquiry is done using categories.
     * See CATIA UDDI documentation for finding the list of all tModel keys.
     * @param bindingLocalName The name of the binding tModel to retrieve, not null.
     * @return the associated tModel key. null is returned when not found.
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public string getBindingTModelKey(string bindingLocalName) {
        // Preconditions
        if (bindingLocalName == null)
            throw new java.lang.NullPointerException("Missing required binding tModel name parameter");

        // Retrieve tModel list
        com.quavanex.uddiitf.ITModelInfo tModelInfo = InterfaceInquiry.findBindingTModel(_connection, bindingLocalName);

        // Adapt to catjwsinfra.
        return tModelInfo == null ? null : tModelInfo.getTModelKey();
    }
    /**
     * Retrieves CATIA UDDI binding tModels peratinent informations.
     * See CATIA UDDI documentation for finding the list of WSDL binding(s) tModel.
     * @return the list of Binding tModel details.<br>
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public java.util.Vector getBindingTModelInfos() {
        // Retrieve tModel list
        java.util.Vector tModels = InterfaceInquiry.getBindingTModels(_connection);
        // Adapt to catjwsinfra.
        java.util.Vector tModelInfos = new java.util.Vector(tModels.size());
        // One BindingTModelInfo per tModel, keeping the registry order.
        for (int i=0; i<tModels.size(); i++) {
            com.quavanex.uddiitf.ITModel tModel = (com.quavanex.uddiitf.ITModel)tModels.elementAt(i);
            com.quavanex.catjwsinfra.uddi.model.BindingTModelInfo tModelInfo = new com.quavanex.catjwsinfra.uddi.model.BindingTModelInfo();
            tModelInfo.setTModelKey(tModel.getTModelKey());
            tModelInfo.setTModelName(tModel.getName());
            string overviewUrl = tModel.getOverviewDoc() == null ? null : tModel.getOverviewDoc().getOverviewURL();
            tModelInfo.setWsdlItfOverviewUrl(overviewUrl);
            // Get targets namespace and portType references
            java.util.Vector categories = tModel.getCategoryBag();
            for (int j=0; j<categories.size(); j++) {
                com.quavanex.uddiitf.IKeyedReference keyedReference = (com.quavanex.uddiitf.IKeyedReference)categories.elementAt(j);
                // "XML namespace" gives the target namespace, "WSDL portType reference" the key of
                // the portType the binding refers to.
                if ( "XML namespace".Equals(keyedReference.getKeyName()) )
                    tModelInfo.setWsdlItfTargetNamespace(keyedReference.getKeyValue());
                else if ( "WSDL portType reference".Equals(keyedReference.getKeyName()) )
                    tModelInfo.setPortTypeTModelKey(keyedReference.getKeyValue());
            }
            tModelInfos.addElement(tModelInfo);
        }
        // Each element is a BindingTModelInfo.
        return tModelInfos;
    }
    /**
     * Retrieves CATIA UDDI peratinent binding tModel informations.
     * See CATIA UDDI documentation for finding the list of binding(s) tModel.
     * @param portTypeTModelKey The tModel key of the binding to retrieve, not null.
     * @return the binding tModel detail.
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public com.quavanex.catjwsinfra.uddi.model.BindingTModelInfo getBindingTModelInfo(string portTypeTModelKey) {
        // Preconditions
        if (portTypeTModelKey == null)
            throw new java.lang.NullPointerException("Missing required portType tModelKey parameter");

        // Retrieve binding tModel.
        com.quavanex.uddiitf.ITModel tModel = InterfaceInquiry.getBindingTModelDetail(_connection, portTypeTModelKey);
        // Adapt to catjwsinfra.
        com.quavanex.catjwsinfra.uddi.model.BindingTModelInfo tModelInfo = null;

        // An unknown key gives a null result.
        if (tModel != null)
        {
            tModelInfo = new com.quavanex.catjwsinfra.uddi.model.BindingTModelInfo();
            tModelInfo.setTModelKey(tModel.getTModelKey());
            tModelInfo.setTModelName(tModel.getName());
            string overviewUrl = tModel.getOverviewDoc() == null ? null : tModel.getOverviewDoc().getOverviewURL();
            tModelInfo.setWsdlItfOverviewUrl(overviewUrl);
            // Get targets namespace and portType references
            java.util.Vector categories = tModel.getCategoryBag();
            for (int j=0; j<categories.size(); j++) {
                com.quavanex.uddiitf.IKeyedReference keyedReference = (com.quavanex.uddiitf.IKeyedReference)categories.elementAt(j);
                // Same category mapping as getBindingTModelInfos.
                if ( "XML namespace".Equals(keyedReference.getKeyName()) )
                    tModelInfo.setWsdlItfTargetNamespace(keyedReference.getKeyValue());
                else if ( "WSDL portType reference".Equals(keyedReference.getKeyName()) )
                    tModelInfo.setPortTypeTModelKey(keyedReference.getKeyValue());
            }
        }

        // Null when the key is not found.
        return tModelInfo;
    }
    /**
     * Retrieves Business service keys.
     * @return the list of the business service keys.
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public java.util.Vector getBusinessServiceKeys() {
        // Retrieve service list
        java.util.Vector servicesInfos = ServiceInquiry.findServices(_connection);
        // Adapt to catjwsinfra.
        java.util.Vector serviceKeys = new java.util.Vector(servicesInfos.size());
        // Service keys are copied in registry order. No services gives an empty Vector.
        for (int i=0; i<servicesInfos.size(); i++) {
            com.quavanex.uddiitf.IServiceInfo serviceInfo = (com.quavanex.uddiitf.IServiceInfo)servicesInfos.elementAt(i);
            serviceKeys.addElement(serviceInfo.getServiceKey());
        }
        // The Vector holds service key strings.
        return serviceKeys;
    }
    /**
     * Retrieves a specific business service key from its name.
     * @param serviceName The name of the service,not null.
     * @return a service key.
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public string getBusinessServiceKey(string serviceName) {
        // Preconditions
        if (serviceName == null)
            throw new com.quavanex.catjwsinfra.uddi.UDDIInquiryException("Missing required service name parameter");

        // Retrieve business service info.
        com.quavanex.uddiitf.IServiceInfo serviceInfo = ServiceInquiry.findService(_connection, serviceName);

        // Adapt to catjwsinfra.
        return serviceInfo == null ? null : serviceInfo.getServiceKey();
    }
    /**
     * Retrieves Business services detail information.
     * @return the list of the business services description.
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public java.util.Vector getBusinessServices() {
        // Retrieve service detail
        java.util.Vector businessServices = ServiceInquiry.getServicesDetail(_connection);
        // The default category is read once before the loop. It is cached, so this costs at most
        // one registry call per cache lifetime, and its key is reused for every service.
        com.quavanex.catjwsinfra.uddi.model.CategoryTModelInfo defaultCategoryInfo = getDefaultCategoryInfo();
        // Adapt to catjwsinfra.
        java.util.Vector servicesInfos = new java.util.Vector(businessServices.size());
        for (int i=0; i<businessServices.size(); i++) {
            com.quavanex.uddiitf.IBusinessService businessService = (com.quavanex.uddiitf.IBusinessService)businessServices.elementAt(i);
            com.quavanex.catjwsinfra.uddi.model.BusinessServiceInfo businessServiceInfo = new com.quavanex.catjwsinfra.uddi.model.BusinessServiceInfo();
            businessServiceInfo.setServiceKey(businessService.getServiceKey());
            // Service name
            java.util.Vector businessServiceNames = businessService.getNames();
            // A service with no names gets a null name. Otherwise only the first name is used.
            string businessServiceName = businessServiceNames.size() <= 0 ? null :
                                        ((com.quavanex.uddiitf.IName)businessServiceNames.elementAt(0)).getText();
            businessServiceInfo.setServiceName(businessServiceName);
            // WSDL implementation data
            java.util.Vector categories = businessService.getCategoryBag();
            for (int j=0; j<categories.size(); j++) {
                com.quavanex.uddiitf.IKeyedReference keyedReference = (com.quavanex.uddiitf.IKeyedReference)categories.elementAt(j);
                // Service categories give the implementation namespace and the WSDL overview URL.
                // Key names must match exactly, and the last match wins.
                if ( "XML namespace".Equals(keyedReference.getKeyName()) )
                    businessServiceInfo.setWsdlImplTargetNamespace(keyedReference.getKeyValue());
                else if ( "urn:x-quavanex:service:wsdl".Equals(keyedReference.getKeyName()) )
                    businessServiceInfo.setWsdlImplOverviewUrl(keyedReference.getKeyValue());
            }
            // Binding template information(s)
            java.util.Vector bindingTemplates = businessService.getBindingTemplates();
            // Normally this should contain only one binding template
            if (bindingTemplates.size()==1)
            {
                com.quavanex.uddiitf.IBindingTemplate bindingTemplate = (com.quavanex.uddiitf.IBindingTemplate)bindingTemplates.elementAt(0);
                com.quavanex.catjwsinfra.uddi.model.BindingTemplateInfo bindingTemplateInfo = new com.quavanex.catjwsinfra.uddi.model.BindingTemplateInfo();
                bindingTemplateInfo.setBindingKey(bindingTemplate.getBindingKey());
                // The access point is read without a null check, so a template must carry one.
                bindingTemplateInfo.setAccessPoint(bindingTemplate.getAccessPoint().getText());
                // Get tModel instance details
                com.quavanex.uddiitf.ITModelInstanceDetail tModelInstanceDetail = bindingTemplate.getTModelInstanceDetail();
                // The instance detail is read without a null check, so each template must carry
                // one.
                java.util.Vector tModelInstanceInfos = tModelInstanceDetail.getTModelInstanceInfos();
                // Retrieve referenced port type tModel and binding tModel keys
                for (int j=0; j<tModelInstanceInfos.size(); j++) {
                    com.quavanex.uddiitf.ITModelInstanceInfo tModelInstanceInfo = (com.quavanex.uddiitf.ITModelInstanceInfo)tModelInstanceInfos.elementAt(j);
                    string instanceParams = tModelInstanceInfo.getInstanceDetail() == null ? null : tModelInstanceInfo.getInstanceDetail().getInstanceParams();
                    // Only the tModel instance that carries instance parameters is read as the
                    // WSDL binding. Its parameters give the port name and its key gives the
                    // binding tModel key. If several carry parameters, the last one wins.
                    if ( instanceParams != null) {
                        bindingTemplateInfo.setPortName(instanceParams);
                        bindingTemplateInfo.setBindingTModelKey(tModelInstanceInfo.getTModelKey());
                    }
                    else if ( !tModelInstanceInfo.getTModelKey().Equals(defaultCategoryInfo.getTModelKey(), System.StringComparison.OrdinalIgnoreCase) )
                        bindingTemplateInfo.setPortTypeTModelKey(tModelInstanceInfo.getTModelKey());
                }

                businessServiceInfo.setBindingTemplateInfo(bindingTemplateInfo);
            }
            // Every service is added, whether or not a binding template was attached.
            servicesInfos.addElement(businessServiceInfo);
        }
        // Each element is a BusinessServiceInfo, in registry order.
        return servicesInfos;
    }
    /**
     * Retrieves Business services information that match the specified port type tModel key.
     * @param portTypeTModelKey The tModel key of the port type,not null.
     * @return the list of the business services description.
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public java.util.Vector getBusinessServices(string portTypeTModelKey) {
        // A null key is rejected before the full service list is fetched.
        if (portTypeTModelKey == null)
            throw new java.lang.NullPointerException("Missing required portType parameter");
        // Retrieve all services
        java.util.Vector allBusinessServices = getBusinessServices();
        // Filter all services accordingly to the specifier port type tModel key.
        java.util.Vector filterBusinessServices = new java.util.Vector(allBusinessServices.size());
        // Filtering happens client-side over every published service, so each call fetches and
        // adapts the whole list.
        for(int i=0; i<allBusinessServices.size(); i++) {
            com.quavanex.catjwsinfra.uddi.model.BusinessServiceInfo businessServiceInfo = (com.quavanex.catjwsinfra.uddi.model.BusinessServiceInfo)allBusinessServices.elementAt(i);
            com.quavanex.catjwsinfra.uddi.model.BindingTemplateInfo  bindingTemplateInfo = businessServiceInfo.getBindingTemplateInfo();
            // The binding template info is dereferenced before the comparison. The key is compared
            // with ordinal, case-sensitive equality, unlike the case-insensitive category test
            // used when the info was built.
            if (portTypeTModelKey.Equals(bindingTemplateInfo.getPortTypeTModelKey()))
                filterBusinessServices.addElement(businessServiceInfo);
        }

        // Empty when no service references the given portType key.
        return filterBusinessServices;
    }
    /**
     * Retrieves Binding templates.
     * @return the list of all binding templates.
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public java.util.Vector getBindingTemplates() {
        // Retrieve all binding templates.
        java.util.Vector bindingTemplates = ServiceInquiry.findBindings(_connection);
        // Read once and reused as the category key that is excluded from portType detection for
        // every template.
        com.quavanex.catjwsinfra.uddi.model.CategoryTModelInfo defaultCategoryInfo = getDefaultCategoryInfo();
        // Adapt to catjwsinfra.
        java.util.Vector bindingTemplatesInfo = new java.util.Vector(bindingTemplates.size());
        for (int i=0; i<bindingTemplates.size(); i++) {
            com.quavanex.uddiitf.IBindingTemplate bindingTemplate = (com.quavanex.uddiitf.IBindingTemplate)bindingTemplates.elementAt(i);
            com.quavanex.catjwsinfra.uddi.model.BindingTemplateInfo bindingTemplateInfo = new com.quavanex.catjwsinfra.uddi.model.BindingTemplateInfo();
            bindingTemplateInfo.setBindingKey(bindingTemplate.getBindingKey());
            // The access point and instance detail are required here as well. Unlike
            // getBindingTemplate, a null default category is not guarded against.
            bindingTemplateInfo.setAccessPoint(bindingTemplate.getAccessPoint().getText());
            // Get tModel instance details
            com.quavanex.uddiitf.ITModelInstanceDetail tModelInstanceDetail = bindingTemplate.getTModelInstanceDetail();
            java.util.Vector tModelInstanceInfos = tModelInstanceDetail.getTModelInstanceInfos();
            // Retrieve referenced port type tModel and binding tModel keys
            for (int j=0; j<tModelInstanceInfos.size(); j++) {
                // Same split as in getBusinessServices: an instance with parameters is the
                // binding, and an instance without them that is not the category is the port type.
                com.quavanex.uddiitf.ITModelInstanceInfo tModelInstanceInfo = (com.quavanex.uddiitf.ITModelInstanceInfo)tModelInstanceInfos.elementAt(j);
                string instanceParams = tModelInstanceInfo.getInstanceDetail() == null ? null : tModelInstanceInfo.getInstanceDetail().getInstanceParams();
                if ( instanceParams != null) {
                    bindingTemplateInfo.setPortName(instanceParams);
                    bindingTemplateInfo.setBindingTModelKey(tModelInstanceInfo.getTModelKey());
                }
                else if ( !tModelInstanceInfo.getTModelKey().Equals(defaultCategoryInfo.getTModelKey(), System.StringComparison.OrdinalIgnoreCase) )
                    bindingTemplateInfo.setPortTypeTModelKey(tModelInstanceInfo.getTModelKey());
            }

            // Every template is returned, even one where no portType key was found.
            bindingTemplatesInfo.addElement(bindingTemplateInfo);
        }
        // Each element is a BindingTemplateInfo, in registry order.
        return bindingTemplatesInfo;
    }
    /**
     * Retrieves detailled informations about a specified binding template.
     * @param serviceKey The UDDI binding key (or service key for first implementation).
     * @return the specifier binding template informations.
     * @exception com.quavanex.catjwsinfra.uddi.UDDIInquiryException If an error occurs while inquiring UDDI.
     */
    public com.quavanex.catjwsinfra.uddi.model.BindingTemplateInfo getBindingTemplate(string serviceKey) {
        // A null key is rejected before any registry call or category lookup.
        if (serviceKey == null)
            throw new java.lang.NullPointerException("Missing required serviceKey parameter");
        // Get CATIA default category information.
        com.quavanex.catjwsinfra.uddi.model.CategoryTModelInfo defaultCategoryInfo = getDefaultCategoryInfo();
        // Retrieve the specified binding template
        com.quavanex.uddiitf.IBindingTemplate bindingTemplate = ServiceInquiry.findBinding(_connection, serviceKey);
        // Adapt to catjwsinfra.
        com.quavanex.catjwsinfra.uddi.model.BindingTemplateInfo bindingTemplateInfo = null;

        // A template is adapted only when both the default category and the binding are found. If
        // either lookup returns null, the result is null.
        if (defaultCategoryInfo != null && bindingTemplate != null) {
            bindingTemplateInfo = new com.quavanex.catjwsinfra.uddi.model.BindingTemplateInfo();
            bindingTemplateInfo.setBindingKey(bindingTemplate.getBindingKey());
            bindingTemplateInfo.setAccessPoint(bindingTemplate.getAccessPoint().getText());
            // Get tModel instance details
            com.quavanex.uddiitf.ITModelInstanceDetail tModelInstanceDetail = bindingTemplate.getTModelInstanceDetail();
            java.util.Vector tModelInstanceInfos = tModelInstanceDetail.getTModelInstanceInfos();
            // Retrieve referenced port type tModel and binding tModel keys
            for (int j=0; j<tModelInstanceInfos.size(); j++) {
                // Same binding and portType split as the other template adapters.
                com.quavanex.uddiitf.ITModelInstanceInfo tModelInstanceInfo = (com.quavanex.uddiitf.ITModelInstanceInfo)tModelInstanceInfos.elementAt(j);
                string instanceParams = tModelInstanceInfo.getInstanceDetail() == null ? null : tModelInstanceInfo.getInstanceDetail().getInstanceParams();
                if ( instanceParams != null) {
                    bindingTemplateInfo.setPortName(instanceParams);
                    bindingTemplateInfo.setBindingTModelKey(tModelInstanceInfo.getTModelKey());
                }
                else if ( !tModelInstanceInfo.getTModelKey().Equals(defaultCategoryInfo.getTModelKey(), System.StringComparison.OrdinalIgnoreCase) )
                    bindingTemplateInfo.setPortTypeTModelKey(tModelInstanceInfo.getTModelKey());
            }
        }

        // Null when the binding or the default category is missing.
        return bindingTemplateInfo;
    }
    /**
     * UDDI connexion
     */
    private Connection _connection;}
}
