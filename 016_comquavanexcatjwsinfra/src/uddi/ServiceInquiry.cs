/*
 * Queries a UDDI registry through a Connection for the businessServices and bindingTemplates of
 * the connection's business entity. Service searches are scoped by the business key from the
 * inquiry proxy and filtered by a two-entry category bag. findServices feeds getServicesDetail,
 * which fetches full service records in one call, and findBindings, which looks up one binding per
 * service filtered by the default category tModel key. Registry failures are traced and rethrown
 * as UDDIInquiryException; single-result lookups return null on no match and throw on more than
 * one.
 */
using com.ms.vjsharp.lang;
using com.ms.vjsharp.cor;
namespace com.quavanex.catjwsinfra.uddi
{
	
	/// <summary>
	/// Has only static methods and a private constructor, so the class holds no state and is not
	/// instantiated from outside.
	/// </summary>
	[com.ms.vjsharp.cor.JavaFlags(48)]
	public sealed class ServiceInquiry
	{
		
        /// <summary>
        /// Builds the categoryBag that every businessService search in this class filters on, so
        /// findService and findServices match the same set of services.
        /// </summary>
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;")]
        static private java.util.Vector computeBusinessServiceCategoryBag(Connection connection)
		{
            com.quavanex.uddiitf.IKeyedReference defaultReference = Utils.getDefaultCategoryKeyedReference(connection);
            com.quavanex.uddiitf.IKeyedReference wsdlEntityTypeReference = Utils.getWSDLEntityTypeKeyedReference(connection, "service");
            
            /* computing bag of keyedReferences */
            java.util.Vector categories = new java.util.Vector(2);
            // The bag holds exactly two keyedReferences, in this order: the default category and
            // the WSDL entity type "service".
            categories.addElement( defaultReference );
            categories.addElement( wsdlEntityTypeReference);
            return categories;
		} //End of method: java.util.Vector computeBusinessServiceCategoryBag(Connection)
      
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;")]
        [com.ms.vjsharp.cor.JavaFlags(8)]
        public static com.quavanex.uddiitf.IServiceInfo findService(Connection connection, string serviceName)
		{
            // The business key scopes the search to this business entity, so without published
            // business entity info there is nothing to search and the call fails at once.
            if (connection.getInquiryProxy().getBusinessEntityInfo() == null) 
            {
                throw new UDDIInquiryException("Unable to fetch businessEntity information");
            }/*end if*/
            string businessKey;
            businessKey = connection.getInquiryProxy().getBusinessEntityInfo().getBusinessKey();
            
            java.util.Vector serviceInfos = new java.util.Vector(0);
            
            // Any failure inside this block, including one from computing the category bag, is
            // traced and replaced by a UDDIInquiryException that names the service, so callers see
            // one exception type.
            try 
            {
                System.Collections.IList unused = null;
                java.util.Vector categories;
                categories = computeBusinessServiceCategoryBag(connection);
                
                //Compute categoryBag
                com.quavanex.uddiitf.UddiFactory factory;
                factory = connection.getFactory();
                com.quavanex.uddiitf.IName uddiName;
                // The name list holds this single name; the second createName argument is passed
                // as null.
                uddiName = factory.createName(serviceName, null);
                java.util.Vector serviceName_list = new java.util.Vector(1);
                serviceName_list.addElement(uddiName );
                
                //Find the businessService
                com.quavanex.uddiitf.IServiceList serviceList;
                // The two null arguments and int.MaxValue are passed unchanged to the proxy's
                // findService together with the business key, names and category bag.
                serviceList = connection.getProxy().findService(businessKey, serviceName_list, categories, null, null, int.MaxValue);
                serviceInfos = serviceList.getServiceInfos();

            }
            catch (System.Exception exception) 
            {
                java.lang.Throwable th;
                th=ThrowableWrapper.wrapThrowable(exception);
                TraceUtils.traceException(Utils.getTrace(), th);
                throw new UDDIInquiryException("Unable to fetch business service information for name: " + serviceName);
            }/*end try-catch*/
            
            com.quavanex.uddiitf.IServiceInfo found;
            found = null;
            // Zero matches gives null, exactly one gives that serviceInfo, and two or more throw;
            // a found service is therefore unique for this name, business key and category bag.
            if (serviceInfos.size()==1) 
            {
                found = (com.quavanex.uddiitf.IServiceInfo) serviceInfos.elementAt(0);
            }else 
            {
                if (serviceInfos.size()>1) 
                {
                    throw new UDDIInquiryException("A duplicate businessService has been found for name: " + serviceName + " and businessKey: " + businessKey);
                }/*end if*/
            }/*end if-elseif*/
            return found;
		} //End of method: IServiceInfo findService(Connection, string)
		/// <summary>
		/// Unlike findService, this applies no uniqueness check and returns every matching
		/// serviceInfo, or an empty Vector if none matched.
		/// </summary>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;")]
        [com.ms.vjsharp.cor.JavaFlags(8)]
        public static java.util.Vector findServices(Connection connection)
		{
            if (connection.getInquiryProxy().getBusinessEntityInfo() == null) 
            {
                throw new UDDIInquiryException("Unable to fetch businessEntity information");
            }/*end if*/
            string businessKey;
            businessKey = connection.getInquiryProxy().getBusinessEntityInfo().getBusinessKey();
            
            java.util.Vector serviceInfos = new java.util.Vector(0);
            
            try 
            {
                //Compute categories
                java.util.Vector serviceName_list = new java.util.Vector(1);
                // "%" is passed as the name instead of a specific service name, so the search is
                // not tied to one name; the business key and category bag still apply.
                serviceName_list.addElement(connection.getFactory().createName("%", null));//$NON-NLS-1$
                
                //Compute categoryBag
                java.util.Vector categories;
                categories = computeBusinessServiceCategoryBag(connection);
                
                //Find the businessService
                com.quavanex.uddiitf.IServiceList serviceList;
                serviceList = connection.getProxy().findService(businessKey, serviceName_list, categories, null, null, int.MaxValue);
                serviceInfos = serviceList.getServiceInfos();
            }
            catch (System.Exception exception) 
            {
                java.lang.Throwable th;
                th=ThrowableWrapper.wrapThrowable(exception);
                TraceUtils.traceException(Utils.getTrace(), th);
                throw new UDDIInquiryException("Unable to fetch businessServices information");
            }/*end try-catch*/
            return serviceInfos;
		} //End of method: java.util.Vector findServices(Connection)
		/// <summary>
		/// Returns the full businessService records for every service findServices reports; an
		/// exception from findServices passes through unchanged because that call is outside the
		/// try block.
		/// </summary>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;")]
        [com.ms.vjsharp.cor.JavaFlags(8)]
        public static java.util.Vector getServicesDetail(Connection connection)
		{
            java.util.Vector serviceInfos = findServices(connection);
            
            //Traverse list to extract serviceKeys
            java.util.Vector serviceKeys = new java.util.Vector(serviceInfos.size());
            com.quavanex.uddiitf.IServiceInfo serviceInfo;
            // Service keys are collected in the same order as the serviceInfos, so the detail
            // request covers each found service.
            for (int i = 0; i < serviceInfos.size(); i++) 
            {
                serviceInfo = (com.quavanex.uddiitf.IServiceInfo) serviceInfos.elementAt(i);
                serviceKeys.addElement(serviceInfo.getServiceKey() );
            }/*end for*/
            
            java.util.Vector serviceInfoDetails = new java.util.Vector(0);
            
            //Prevents calling getServiceDetail() with an empty vector arg list
            if (serviceInfos.size() != 0) 
            {
                try 
                {
                    //Make actual call to the UDDI registry
                    com.quavanex.uddiitf.IServiceDetail serviceDetail;
                    // A single registry call fetches the details for all keys at once, rather than
                    // one call per service.
                    serviceDetail = connection.getProxy().getServiceDetail(serviceKeys);
                    serviceInfoDetails = serviceDetail.getBusinessServices();
                }
                catch (System.Exception exception) 
                {
                    java.lang.Throwable th;
                    th=ThrowableWrapper.wrapThrowable(exception);
                    TraceUtils.traceException(Utils.getTrace(), th);
                    throw new UDDIInquiryException("Unable to fetch businessServices information");
                }/*end try-catch*/
            }/*end if*/
            // When no services were found this is the empty Vector created above, not null.
            return serviceInfoDetails;
		} //End of method: java.util.Vector getServicesDetail(Connection)
      
		/// <summary>
		/// Looks up the bindingTemplate of one service, filtered by the key of the default category
		/// tModel.
		/// </summary>
		[com.ms.vjsharp.cor.JavaFlags(8)]
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;")]
        public static com.quavanex.uddiitf.IBindingTemplate findBinding(Connection connection, string serviceKey)
		{
            //Compute categories
            string tModelKey;
            // The default category tModel is queried again on every call, so findBindings repeats
            // this lookup once per service.
            tModelKey =  TModelInquiry.findDefaultCategoryTModelInfo(connection).getTModelKey();
            
            // Without the category key the binding search would have no tModel filter, so a
            // missing key is an error.
            if (tModelKey == null) 
            {
                throw new UDDIInquiryException("Unable to fetch default tModel category information");
            }/*end if*/
            
            java.util.Vector bindingTemplates = new java.util.Vector(0);
            
            try 
            {
                //Compute categoryBag
                java.util.Vector tModelKeys;
                tModelKeys = new java.util.Vector(2);
                tModelKeys.addElement(tModelKey );
                com.quavanex.uddiitf.IBindingDetail bindingDetail;
                // The first argument is null; only the service key, the single-entry tModel key
                // list and int.MaxValue are passed.
                bindingDetail = connection.getProxy().findBinding(null, serviceKey, tModelKeys, int.MaxValue);
                bindingTemplates = bindingDetail.getBindingTemplates();
            }
            catch (System.Exception exception) 
            {
                java.lang.Throwable th;
                th=ThrowableWrapper.wrapThrowable(exception);
                TraceUtils.traceException(Utils.getTrace(), th);
                throw new UDDIInquiryException("Unable to fetch bindingTemplate information for serviceKey: " + serviceKey);
            }/*end try-catch*/
            
            com.quavanex.uddiitf.IBindingTemplate found;
            found = null;
            // Same rule as findService: no match gives null, one match is returned, more than one
            // throws.
            if (bindingTemplates.size()==1) 
            {
                found = (com.quavanex.uddiitf.IBindingTemplate) bindingTemplates.elementAt(0);
            }else 
            {
                if (bindingTemplates.size()>1) 
                {
                    throw new UDDIInquiryException("A duplicate bindingTemplate has been found for serviceKey: " + serviceKey);
                }/*end if*/
            }/*end if-elseif*/
            return found;
		} //End of method: IBindingTemplate findBinding(Connection, string)
      /// <summary>
      /// The result has one entry per service from findServices, in the same order, and an entry is
      /// null where that service had no matching binding.
      /// </summary>
      [com.ms.vjsharp.cor.JavaFlags(8)]
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/uddi/UDDIInquiryException;")]
        public static java.util.Vector findBindings(Connection connection)
		{
            
            java.util.Vector serviceInfos = findServices(connection);
            
            com.quavanex.uddiitf.IServiceInfo serviceInfo;
            java.util.Vector bindingTemplates = new java.util.Vector();
            // The count is read once before the loop; a failing findBinding stops the loop and its
            // exception propagates, so no partial list is returned.
            for (int i = 0, count = serviceInfos.size(); i < count; i++) 
            {
                serviceInfo = (com.quavanex.uddiitf.IServiceInfo) serviceInfos.elementAt(i);
                com.quavanex.uddiitf.IBindingTemplate bindingTemplate = findBinding(connection, serviceInfo.getServiceKey());
                bindingTemplates.addElement(bindingTemplate);
            }/*end for*/
            
            return bindingTemplates;
		} //End of method: java.util.Vector findBindings(Connection)
      /// <summary>
      /// ObjectImpl.clone is called first and its return value is not used; the copy returned is
      /// the shallow field copy from base.MemberwiseClone.
      /// </summary>
      [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
      [com.ms.vjsharp.cor.JavaFlags(4227077)]
		public new object MemberwiseClone()
		{
            ObjectImpl.clone(this);
            return base.MemberwiseClone();
        
		} //End of method: object MemberwiseClone()
      /// <summary>
      /// The string form comes from ObjectImpl.jloToString rather than the default object ToString.
      /// </summary>
      [com.ms.vjsharp.cor.JavaFlags(4227073)]
		public override string ToString()
		{
            return ObjectImpl.jloToString(this);
        
		} //End of method: string ToString()
      
		private ServiceInquiry()
		{
		} //End of empty constructor
	} //End of class: public sealed class ServiceInquiry
} //End of namespace: com.quavanex.catjwsinfra.uddi
