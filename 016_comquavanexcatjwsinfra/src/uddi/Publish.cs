using com.ms.vjsharp.lang;
using com.ms.vjsharp.cor;
namespace com.quavanex.catjwsinfra.uddi
{
	
	/// <summary>
	/// Publishes or removes this product's tModels, business entity and business services through
	/// one registry connection. The connection is held for the object's lifetime and is never
	/// replaced, so every call talks to the same registry session.
	/// </summary>
	public sealed class Publish
	{
      [com.ms.vjsharp.cor.JavaFlags(0)]
		public Publish(Connection connection)
		{
			_connection = connection;
		} //End of method: void Publish(Connection)
      [com.ms.vjsharp.cor.JavaThrownExceptions("2;com/quavanex/catjwsinfra/uddi/UDDIPublishException;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;")]
      private void checkRequiredTModels()
		{
            // Every category name must resolve to at least one tModel. The first one missing stops
            // the whole publish before anything is written to the registry.
            for(int x=0;x<requiredTModelCategoryNames.Length;x++)
            {
                string categoryName;
               categoryName = requiredTModelCategoryNames[x];
                        
                try 
                {
                    
                    // Fetch the tModels
                    com.quavanex.uddiitf.ITModelList list = null;
                    // Searching by category name with no other filters and the maximum row count,
                    // so any tModel carrying that name counts as present.
                    list = _connection.getProxy().findTModel(categoryName, null, null, null, int.MaxValue);
                    // Check the tModels
                    if (list.getTModelInfos().size()==0) 
                        {
                            TraceUtils.traceInfo(Utils.getTrace(), "Missing " + categoryName + " tModel from UDDI registry");
                            // This throw happens inside the try, so the catch below catches it.
                            // The caller sees UDDIInquiryException, not UDDIPublishException, for
                            // a missing category as well as for a failed lookup.
                            throw new UDDIPublishException("One or more tModel required by OASIS Technical Note 2.0.2 cannot be found in the UDDI registry");
                        }
                } 
                catch (System.Exception exception) 
                {
                    java.lang.Throwable th;
                    th=ThrowableWrapper.wrapThrowable(exception);
                    TraceUtils.traceException(Utils.getTrace(), th);
                    // The original exception is only traced. The new exception carries just the
                    // category name, so the trace is the only place the cause is kept.
                    throw new UDDIInquiryException("Unable to fetch category tModels information for name: " + categoryName);
                } //End of try-catch block
            }
		} //End of method: void checkRequiredTModels()
      /// <summary>
      /// Publishes the portType and binding tModels for each interface descriptor marked CAA. It
      /// returns false if any exposed descriptor failed, but keeps going through the rest instead
      /// of stopping at the first failure.
      /// </summary>
      private bool publishInterfaces(bool overwrite)
		{
            bool allPublished = true;
            
            // fetch the interfaces (portTypes) descriptors
            // read the portType's XML descriptor documents from the file system
            java.util.Map interfaceDescriptors;
            interfaceDescriptors = InterfaceDescriptor.readDescriptors();
            
            // process each portType
            java.util.Iterator iter;
            iter = interfaceDescriptors.keySet().iterator();
            while (iter.hasNext()) 
            {
                string interfaceId;
                interfaceId = ((string) iter.next());
                string interfaceName;
                interfaceName = Utils.getLocalPartFromId(interfaceId);
                InterfaceDescriptor interfaceDescriptor;
                interfaceDescriptor = (InterfaceDescriptor) interfaceDescriptors.get(interfaceId);
                    // Internal-only descriptors are never published, because no registry entry
                    // points at them.
                    if (interfaceDescriptor.isCaa()) 
                    {
                        // This is a _CAA _Exposed interface descriptor
                        
                        TraceUtils.traceInfo(Utils.getTrace(), "Publishing the following CAA Interface Descriptor file: " + interfaceName + ".xmlid");
                        
                        try 
                        {
                            // Get the URL where the client will find the WSDL interface document.
                            string locationUrl;
                            locationUrl = CATWSDLServlet.getWsdlInterfaceDocumentUrl(interfaceId);
                            TraceUtils.traceInfo(Utils.getTrace(), "WSDL interface document URL: " + locationUrl);
                            
                            // A null URL or id is logged and counted as a failure rather than
                            // thrown, so one bad descriptor does not block the others.
                            if (interfaceName != null && interfaceId != null && locationUrl != null) 
                            {
                                // all is well, proceed to publish!!
                                
                                // Publish the portType to the UDDI registry
                                InterfacePublish.publishPortTypeTModel(_connection, overwrite, interfaceName, interfaceId, locationUrl);
                                
                                // Publish the binding to the UDDI registry
                                InterfacePublish.publishBindingTModel(_connection, overwrite, interfaceName, interfaceId, locationUrl);
                            } /*end if*/
                            else 
                            {
                                TraceUtils.traceError(Utils.getTrace(), "Unable to publish the following CAA interface descriptor file: " + interfaceName + ".xmlid");
                                TraceUtils.traceError(Utils.getTrace(), "Interface name:" + interfaceName);
                                TraceUtils.traceError(Utils.getTrace(), "Interface descriptor ID:" + interfaceId);
                                TraceUtils.traceError(Utils.getTrace(), "WSDL interface document URL:" + locationUrl);
                                allPublished = false;
                            } /*end if-else*/
                        } /*end try*/
                        catch (System.Exception exception) 
                        {
                            java.lang.Throwable t;
                            t=ThrowableWrapper.wrapThrowable(exception);
                            TraceUtils.traceInfo(Utils.getTrace(), "Unable to publish the following CAA interface descriptor file: " + interfaceName + ".xmlid");
                            TraceUtils.traceException(Utils.getTrace(), t);
                            // Any exception from the lookup or the publish calls is swallowed
                            // here. It only clears the return flag and does not reach publishAll.
                            allPublished = false;
                        } /*end try-catch */
                    } /*end if CAA Exposed */
                    else 
                    {
                        // There is no need to do anything because internal only services
                        // do not point to an interface listed on the registry.
                        TraceUtils.traceInfo(Utils.getTrace(), "Skipping the following internal interface descriptor file: " + interfaceName + ".xmlid");
                    } /*end if-else*/
            } /*end while loop*/
            
            return allPublished;
		} //End of method: bool publishInterfaces(bool)
      [com.ms.vjsharp.cor.JavaThrownExceptions("2;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;com/quavanex/catjwsinfra/uddi/UDDIPublishException;")]
      private bool publishServices(bool overwrite)
		{
            bool allPublished = true;
            
            // fetch the service descriptors
            // read the service's XML descriptor documents from the file system
            java.util.Map serviceDescriptors;
            serviceDescriptors = ServiceDescriptor.readDescriptors();
            
            // process each service
            java.util.Iterator iter;
            iter = serviceDescriptors.keySet().iterator();
            while (iter.hasNext()) 
            {
                string serviceId;
                serviceId = ((string) iter.next());
                string serviceName;
                serviceName = Utils.getLocalPartFromId(serviceId);
                ServiceDescriptor serviceDescriptor;
                serviceDescriptor = ((ServiceDescriptor) serviceDescriptors.get(serviceId));
                    if (serviceDescriptor.isCaa()) 
                    {
                        // This is a _CAA _Exposed service descriptor
                        
                        TraceUtils.traceInfo(Utils.getTrace(), "Publishing the following CAA Service Descriptor file: " + serviceName + ".xmlsd");
                        
                        // Fetch the related interface descriptor object and publish it only if it's CAA exposed.
                        InterfaceDescriptor interfaceDescriptor;
                        interfaceDescriptor = serviceDescriptor.getInterfaceDescriptor();
                        string interfaceId;
                        interfaceId = interfaceDescriptor.getId();
                        string interfaceName;
                        interfaceName = Utils.getLocalPartFromId(interfaceId);
                        if (interfaceDescriptor.isCaa()) 
                        {
                            
                            // This is a valid service descriptor with a valid related interface descriptor that are both CAA exposed
                            // Let's publish them now.
                            TraceUtils.traceInfo(Utils.getTrace(), "Related CAA Interface Descriptor file: " + interfaceName + ".xmlid is not CAA exposed");
                            
                            try 
                            {
                                if (serviceId != null && interfaceId != null) 
                                {
                                    
                                    // All is well, we can proceed to publish the service descriptor to the UDDI registry.
                                    ServicePublish.publishBusinessService(_connection, overwrite, serviceId, interfaceId);
                                } /*end if*/
                                else 
                                {
                                    TraceUtils.traceError(Utils.getTrace(), "Unable to publish the following CAA service descriptor file: " + serviceName + ".xmlsd");
                                    TraceUtils.traceError(Utils.getTrace(), "Service descriptor ID:" + serviceId);
                                    TraceUtils.traceError(Utils.getTrace(), "Interface descriptor ID:" + interfaceId);
                                    allPublished = false;
                                } /*end if-else*/
                            } /*end try*/
                            catch (System.Exception exception) 
                            {
                                java.lang.Throwable t;
                                t=ThrowableWrapper.wrapThrowable(exception);
                                TraceUtils.traceError(Utils.getTrace(), "Unable to publish the following CAA service descriptor file: " + serviceName + ".xmlsd");
                                TraceUtils.traceException(Utils.getTrace(), t);
                                // A failure is traced and recorded in the return flag, and the
                                // loop moves on to the next descriptor.
                                allPublished = false;
                            } /*end try-catch */
                        } /*end if valid related service descriptor */
                        else 
                        {
                            TraceUtils.traceInfo(Utils.getTrace(), "Inconsistent data / Related Interface Descriptor file: " + interfaceName + ".xmlid is not CAA exposed");
                        } /*end if-else*/
                        
                        
                    } /*end if CAA Exposed */
                    else 
                    {
                        TraceUtils.traceInfo(Utils.getTrace(), "Skipping the following internal Service Descriptor file: " + serviceName + ".xmlsd");
                    } /*end if-else*/
            } /*end while loop*/
            return allPublished;
		} //End of method: bool publishServices(bool)
      [com.ms.vjsharp.cor.JavaThrownExceptions("3;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;com/quavanex/catjwsinfra/uddi/UDDIAuthenticationException;com/quavanex/catjwsinfra/uddi/UDDIPublishException;")]
      public void publishAll(bool overwrite)
		{
            if (overwrite) 
             { 
                /*unpublish and clear any cache data*/
                _connection.getInquiryProxy().clearCachedData();
                unpublishAll();
             }                        
            
            this.checkRequiredTModels();
            
            /// Publish the default tModel category to the UDDI registry
            TModelPublish.publishDefaultCategoryTModel(_connection, overwrite);
            
            /// Publish the business entity to the UDDI registry
            BusinessPublish.publishBusiness(_connection, overwrite);
            
            /// Publish the CAA Interface/portType descriptors to the UDDI registry
            bool interfacesPublished = this.publishInterfaces(overwrite);
            
            /// Publish the CAA Service descriptors to the UDDI registry
            bool servicesPublished = this.publishServices(overwrite);
            
            if (!interfacesPublished || !servicesPublished) 
            {
                throw new UDDIPublishException("One or more CAA descriptors could not be published to the UDDI registry");
            }/*end if*/
		} //End of method: void publishAll(bool)
      [com.ms.vjsharp.cor.JavaThrownExceptions("3;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;com/quavanex/catjwsinfra/uddi/UDDIAuthenticationException;com/quavanex/catjwsinfra/uddi/UDDIPublishException;")]
      public void unpublishAll()
		{
                // determine if that the categories are published before deleting
                if (_connection.getInquiryProxy().getDefaultCategoryInfo() != null) 
                {
                    
                    // unpublish interfaces
                    InterfacePublish.unpublishBindingTModels(_connection);
                    InterfacePublish.unpublishPortTypeTModels(_connection);
                    
                    //  determine if that the businessEntity is published
                    if (_connection.getInquiryProxy().getBusinessEntityInfo() != null) 
                    {
                        
                        // unpublish interfaces and services, then the businessEntity and tModel category
                        ServicePublish.unpublishBusinessServices(_connection);
                        BusinessPublish.unpublishBusiness(_connection);
                        TModelPublish.unpublishDefaultCategoryTModel(_connection);
                    }/*end if*/
                 }/*end if*/
                
                // The cache is cleared even when nothing was deleted, so later lookups read the
                // registry again.
                _connection.getInquiryProxy().clearCachedData();
		} //End of method: void unpublishAll()
      [com.ms.vjsharp.cor.JavaThrownExceptions("2;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;com/quavanex/catjwsinfra/uddi/UDDIPublishException;")]
      public void unpublishInterface(string portTypeTModelKey)
		{
            if (portTypeTModelKey == null) 
            {
                throw new java.lang.NullPointerException("portType tModelKey is null");
            }/*end if*/
            
            com.quavanex.catjwsinfra.uddi.model.PortTypeTModelInfo portTypeTModel;
            portTypeTModel = _connection.getInquiryProxy().getPortTypeTModelInfo(portTypeTModelKey);
            
            if (portTypeTModel != null) 
            {
                // Traverse from the portType tModel to the binding tModel when done    
                // then delete each in reversed order.
                string portTypeTModelName;
                portTypeTModelName = portTypeTModel.getTModelName();
                string bindingLocalName;
                // The binding tModel is located by a local name derived from the portType tModel's
                // name, not by a stored reference. It is deleted before the portType it was
                // derived from.
                bindingLocalName = Utils.getBindingLocalName(portTypeTModelName);
                string bindingTModelKey;
                bindingTModelKey = _connection.getInquiryProxy().getBindingTModelKey(bindingLocalName);
                
                /*delete the binding tModel*/
                InterfacePublish.unpublishBindingTModel(_connection, bindingTModelKey);
                
                /*delete the portType tModel*/
                InterfacePublish.unpublishPortTypeTModel(_connection, portTypeTModelKey);
                
            } /*end if*/
            
            _connection.getInquiryProxy().clearCachedData();
		} //End of method: void unpublishInterface(string)
      [com.ms.vjsharp.cor.JavaThrownExceptions("2;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;com/quavanex/catjwsinfra/uddi/UDDIPublishException;")]
      public void unpublishService(string serviceKey)
		{
            if (serviceKey == null) 
            {
                throw new java.lang.NullPointerException("businessService serviceKey is null");
            }/*end if*/
            
            ServicePublish.unpublishBusinessService(_connection, serviceKey);
		} //End of method: void unpublishService(string)
      [com.ms.vjsharp.cor.JavaThrownExceptions("3;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;com/quavanex/catjwsinfra/uddi/UDDIAuthenticationException;com/quavanex/catjwsinfra/uddi/UDDIPublishException;")]
      public void unpublishInterfaces()
		{
            
            /*  unpublish the tModels/binding then the tModels/portType*/
            InterfacePublish.unpublishBindingTModels(_connection);
            InterfacePublish.unpublishPortTypeTModels(_connection);
            
            _connection.getInquiryProxy().clearCachedData();
		} //End of method: void unpublishInterfaces()
      [com.ms.vjsharp.cor.JavaThrownExceptions("3;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;com/quavanex/catjwsinfra/uddi/UDDIAuthenticationException;com/quavanex/catjwsinfra/uddi/UDDIPublishException;")]
      public void unpublishServices()
		{
            
            /*  unpublish the businessService*/
            ServicePublish.unpublishBusinessServices(_connection);
            
            _connection.getInquiryProxy().clearCachedData();
		} //End of method: void unpublishServices()
      [com.ms.vjsharp.cor.JavaThrownExceptions("3;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;com/quavanex/catjwsinfra/uddi/UDDIAuthenticationException;com/quavanex/catjwsinfra/uddi/UDDIPublishException;")]
      public void unpublishBusiness()
		{
            BusinessPublish.unpublishBusiness(_connection);
            
            _connection.getInquiryProxy().clearCachedData();
		} //End of method: void unpublishBusiness()
      [com.ms.vjsharp.cor.JavaThrownExceptions("2;com/quavanex/catjwsinfra/uddi/UDDIPublishException;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;")]
      public void unpublishDefaultCategory()
		{
            TModelPublish.unpublishDefaultCategoryTModel(_connection);
            
            _connection.getInquiryProxy().clearCachedData();
		} //End of method: void unpublishDefaultCategory()
      [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
      [com.ms.vjsharp.cor.JavaFlags(4227077)]
		public new object MemberwiseClone()
		{
            ObjectImpl.clone(this);
            return base.MemberwiseClone();
        
		} //End of method: object MemberwiseClone()
      [com.ms.vjsharp.cor.JavaFlags(4227073)]
		public override string ToString()
		{
            return ObjectImpl.jloToString(this);
        
		} //End of method: string ToString()
      
        Connection _connection;
        /// <summary>
        /// Names of the category tModels that must already be in the registry before publishing.
        /// These are the canonical tModels of the OASIS Technical Note (WSDL in UDDI 2.0.2).
        /// </summary>
        private static string[] requiredTModelCategoryNames = {Constants.WSDL_ENTITY_TYPE_TMODEL_NAME, Constants.XML_NAMESPACE_TMODEL_NAME, Constants.XML_LOCAL_NAME_TMODEL_NAME,
            Constants.WSDL_PORTTYPE_REFERENCE_TMODEL_NAME, Constants.PROTOCOL_CATEGORIZATION_TMODEL_NAME, Constants.TRANSPORT_CATEGORIZATION_TMODEL_NAME};
	} //End of class: public sealed class Publish
} //End of namespace: com.quavanex.catjwsinfra.uddi
