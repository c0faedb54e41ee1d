using System;

using com.quavanex.catjsystem;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.uddiitf;

namespace com.quavanex.catjwsinfra.uddi
{
	/// <summary>
	/// This class manages the publication (first sub function) and the unpublication (second sub function) of:
	/// 
	/// ?	businessServices.
	/// 
	/// The publication of a businessService performs the underlying publication of a bindingTemplate.
	///  
	/// When the publication of a businessService is requested without overwriting, the 
	/// businessService is searched on the UDDI registry first. If the businessService is 
	/// found, no further operation is done. 
	/// When the publication of a businessService is requested with overwriting, the 
	/// businessService is searched on the UDDI registry first. If the businessService is 
	/// not found, this one is published. If it is found, the existing businessService is
	/// overwritten. 
	/// </summary>
	public sealed class ServicePublish
	{
		/// <summary>Private constructor prevents instantiation.</summary>
		private ServicePublish() 
		{
		}

		/// <summary>Constructs the businessService categoryBag value</summary>
		/// <param name="connection">a UDDI connection</param>
		/// <param name="serviceLocalName">this service name</param>
		/// <param name="serviceDescId">this service ID</param>
		/// <returns>the businessService categoryBag value</returns>
		/// <exception cref="UDDIPublishException">should not occur</exception>
		/// <exception cref="UDDIInquiryException">a UDDI inquiry went wrong</exception>
		private static java.util.Vector computeBusinessServiceCategoryBag(Connection connection, 
			string serviceLocalName, string serviceDescId)
		{
			// Every keyedReference is built before the bag is assembled, so a missing default
			// category tModel or a failing WSDL document URL throws before anything is sent to the
			// registry.
			IKeyedReference defaultCategoryKeyedReference 
				= Utils.getDefaultCategoryKeyedReference(connection);
			IKeyedReference wsdlImplementationDocumentKeyedReference 
				= Utils.getWSDLImplementationDocumentKeyedReference(connection, serviceDescId);
			IKeyedReference wsdlEntityTypeKeyedReference 
				= Utils.getWSDLEntityTypeKeyedReference(connection, "service");
			IKeyedReference xmlLocalNameKeyedReference 
				= Utils.getXMLLocalNameKeyedReference(connection, serviceLocalName);
			IKeyedReference xmlNamespaceKeyedReference 
				= Utils.getXMLNamespaceKeyedReference(connection, serviceDescId);
			// The bag always holds five references, in this order: default category, WSDL
			// implementation document, entity type "service", local name, namespace. The namespace
			// value is the whole service ID, not its local part.
			java.util.Vector categoryBag = new java.util.Vector();
			categoryBag.addElement(defaultCategoryKeyedReference);
			categoryBag.addElement(wsdlImplementationDocumentKeyedReference);
			categoryBag.addElement(wsdlEntityTypeKeyedReference);
			categoryBag.addElement(xmlLocalNameKeyedReference);
			categoryBag.addElement(xmlNamespaceKeyedReference);
			return categoryBag;
		}

		/// <summary>Creates and publishes a businessService in the UDDI registry.</summary>
		/// <param name="connection">a UDDI connection</param>
		/// <param name="overwrite">boolean new businessService overwrites previously published one</param>
		/// <param name="serviceDescId">this service ID</param>
		/// <param name="interfDescId">this portType (interface) ID</param>
		/// <returns>all is fine</returns>
		/// <exception cref="UDDIInquiryException">a UDDI inquiry went wrong</exception>
		/// <exception cref="UDDIAuthenticationException">the UDDI auth information is wrong</exception>
		/// <exception cref="UDDIPublishException">a UDDI publish went wrong</exception>
		public static void publishBusinessService(Connection connection, bool overwrite, 
			string serviceDescId, string interfDescId)
		{
			// Trace
			TraceUtils.traceInfo(Utils.getTrace(), "Publishing businessService in the UDDI registry");
			// The registry lookup and the published name both use the last ':' token of the
			// service ID. Two IDs that share that token therefore match the same businessService.
			string serviceName 
				= Utils.getLocalPartFromId(serviceDescId);
			TraceUtils.traceInfo(Utils.getTrace(), "Service name: " + serviceName);

			// Find any businessService matching with the service name
			string serviceKey 
				= connection.getInquiryProxy().getBusinessServiceKey(serviceName);
			// A null key means no businessService with this name is registered. In that case the
			// overwrite flag has no effect and a new one is always saved.
			if (serviceKey != null)
			{
				// This businessService already exists
				TraceUtils.traceInfo(Utils.getTrace(), "businessService already published");
				TraceUtils.traceInfo(Utils.getTrace(), "serviceKey: " + serviceKey);
				// Without overwrite the method returns before the binding step. An existing
				// service therefore keeps whatever bindingTemplate it already has.
				if (!overwrite)
				{
					// Do nothing => do not overwrite the existing businessService
					TraceUtils.traceInfo(Utils.getTrace(), "Existing businessService not overwritten");
					return;
				}
				// Overwrite the existing businessService
				TraceUtils.traceInfo(Utils.getTrace(), "Overwriting businessService found in the UDDI registry");
			}

			// Fetch the businessEntity Name required slot
			if(connection.getInquiryProxy().getBusinessEntityInfo() == null)
				throw new UDDIInquiryException("Unable to fetch businessEntity information");
			// The inquiry proxy is called again here after the null check, so the check only holds
			// if the proxy returns the same entity info on both calls.
			string businessKey 
				= connection.getInquiryProxy().getBusinessEntityInfo().getBusinessKey();
			UddiFactory factory = connection.getFactory();

			// Trace
			TraceUtils.traceInfo(Utils.getTrace(), "businessKey: " + businessKey);

			// Create a businessService
			IBusinessService businessService 
				= factory.createBusinessService(serviceName, businessKey, null);
			// Set businessService specific slots
			businessService.setServiceKey(serviceKey != null ? serviceKey : "");
			// This can throw UDDIInquiryException or UDDIPublishException before the try block.
			// Those errors reach the caller directly instead of being turned into "Unable to
			// publish businessService".
			java.util.Vector categoryBag 
				= computeBusinessServiceCategoryBag(connection, serviceName, serviceDescId);
			businessService.setCategoryBag(categoryBag);

			// Send a request
			try
			{
				// saveService takes a vector of services. Exactly one is sent, and only element 0
				// of the reply is read.
				java.util.Vector services = new java.util.Vector(1);
				services.addElement(businessService);
				IServiceDetail response = connection.getProxy().saveService(connection.getAuthInfo(), services);

				// Process the specific response
				IBusinessService newBusinessService 
					= (IBusinessService) response.getBusinessServices().elementAt(0);
				// When the key sent was empty the registry assigns one. The binding must use the
				// key from the reply, not the one found by the earlier lookup.
				serviceKey 
					= newBusinessService.getServiceKey();

				// Trace
				TraceUtils.traceInfo(Utils.getTrace(), "Published businessService successfully");
				TraceUtils.traceInfo(Utils.getTrace(), "serviceKey: " + serviceKey);

				// Publish the single bindingTemplate
				publishBindingTemplate(connection, serviceKey, serviceDescId, interfDescId);
			}				
			catch (Exception e)
			{
				// Get the exception
				java.lang.Throwable exception = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e);
				TraceUtils.traceException(Utils.getTrace(), exception);
				// The binding step runs inside this try. Its own UDDIPublishException or
				// UDDIInquiryException is caught here and replaced by this generic message, after
				// being traced.
				throw new UDDIPublishException("Unable to publish businessService");
			}
		}

		/// <summary>
		/// Creates and publishes a binding template associated to a service
		/// in the UDDI registry.
		/// </summary>
		/// <param name="connection">a UDDI connection</param>
		/// <param name="serviceKey">the businessService key</param>
		/// <param name="serviceDescId">this service ID</param>
		/// <param name="interfDescId">this portType (interface) ID</param>
		/// <returns>all is fine</returns>
		/// <exception cref="UDDIInquiryException">a UDDI inquiry went wrong</exception>
		/// <exception cref="UDDIAuthenticationException">the UDDI auth information is wrong</exception>
		/// <exception cref="UDDIPublishException">a UDDI publish went wrong</exception>
		public static void publishBindingTemplate(Connection connection, string serviceKey, 
			string serviceDescId, string interfDescId)
		{
			// Trace
			TraceUtils.traceInfo(Utils.getTrace(), "Publishing bindingTemplate in the UDDI registry");
			// The bindingTemplate is fully assembled in memory first. Nothing is sent until
			// saveBinding, so an exception before that point leaves the registry unchanged.
			UddiFactory factory = connection.getFactory();

			// bindingTemplate modeling
			IBindingTemplate bindingTemplate = factory.createBindingTemplate();

			// bindingKey (dummy slot) 
			// Mandatory slot
			bindingTemplate.setBindingKey("");

			// serviceKey
			// Mandatory slot
			TraceUtils.traceInfo(Utils.getTrace(), "serviceKey: " + serviceKey);
			bindingTemplate.setServiceKey(serviceKey);

			// accessPoint
			// Mandatory slot
			string endpointUrl;
			try
			{
				// Failures in URL computation are traced and turned into a UDDIPublishException.
				// In that case no binding is saved, even though the businessService already
				// exists.
				endpointUrl = CATWSDLServlet.getEndpointUrl(serviceDescId);
				TraceUtils.traceInfo(Utils.getTrace(), "Network endpoint URL: " + endpointUrl);
				IAccessPoint accessPoint = factory.createAccessPoint(endpointUrl, "http");
				bindingTemplate.setAccessPoint(accessPoint);
			}
			catch (Exception e)
			{
				// Get the exception
				java.lang.Throwable exception = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e);
				TraceUtils.traceException(Utils.getTrace(), exception);
				throw new UDDIPublishException("Unable to compute endpoint URL value");
			}

			// tModelInstanceDetail
			// Optional
			ITModelInstanceDetail tModelInstanceDetail = factory.createTModelInstanceDetail();
			// Always three tModelInstanceInfos, in this order: default category, binding,
			// portType. Only the binding entry carries an instanceDetail.
			java.util.Vector tModelInstanceInfos = new java.util.Vector();

			// tModelInstanceInfo (unique default category)
			if(connection.getInquiryProxy().getDefaultCategoryInfo() == null)
				throw new UDDIInquiryException("Missing default category tModel");
			// The key comes from a second call to the inquiry proxy after the null check.
			string categoryTModelKey 
				= connection.getInquiryProxy().getDefaultCategoryInfo().getTModelKey();
			ITModelInstanceInfo tModelInstanceInfo = factory.createTModelInstanceInfo();
			tModelInstanceInfo.setTModelKey(categoryTModelKey);
			tModelInstanceInfos.addElement(tModelInstanceInfo);

			// Interface local name
			string interfName 
				= Utils.getLocalPartFromId(interfDescId);
			// Binding local name
			string bindingName 
				= Utils.getBindingLocalName(interfName);

			// tModelInstanceInfo (binding)
			string bindingTModelKey 
				= connection.getInquiryProxy().getBindingTModelKey(bindingName);
			// The binding tModelKey is not checked for null here. Whatever the inquiry proxy
			// returns is set as is.
			TraceUtils.traceInfo(Utils.getTrace(), "binding tModelKey: " + bindingTModelKey);
			tModelInstanceInfo = factory.createTModelInstanceInfo();
			tModelInstanceInfo.setTModelKey(bindingTModelKey);
			tModelInstanceInfos.addElement(tModelInstanceInfo);
			// Port name is the service's local part plus "Port". For example, the ID "a:b:Svc"
			// gives "SvcPort".
			string serviceName 
				= Utils.getLocalPartFromId(serviceDescId);
			string portName 
				= Utils.getPortLocalName(serviceName);
			TraceUtils.traceInfo(Utils.getTrace(), "wsdl:port name: " + portName);
			IInstanceDetail instanceDetail = factory.createInstanceDetail();
			instanceDetail.setInstanceParams(portName);
			instanceDetail.setOverviewDoc(factory.createOverviewDoc());
			tModelInstanceInfo.setInstanceDetail(instanceDetail);

			// tModelInstanceInfo (portType)
			string portTypeTModelKey 
				= connection.getInquiryProxy().getPortTypeTModelKey(interfName);
			TraceUtils.traceInfo(Utils.getTrace(), "portType tModelKey: " + portTypeTModelKey);
			tModelInstanceInfo = factory.createTModelInstanceInfo();
			tModelInstanceInfo.setTModelKey(portTypeTModelKey);
			tModelInstanceInfos.addElement(tModelInstanceInfo);

			// Set instance detail
			tModelInstanceDetail.setTModelInstanceInfos(tModelInstanceInfos);

			// Create a bindingTemplate for a single serviceTemplate
			bindingTemplate.setTModelInstanceDetail(tModelInstanceDetail);

			// Send a request
			try
			{
				// One bindingTemplate is sent, and only element 0 of the reply is read.
				java.util.Vector bindings = new java.util.Vector(1);
				bindings.addElement(bindingTemplate);
				IBindingDetail response = connection.getProxy().saveBinding(connection.getAuthInfo(), bindings);

				// Process the specific response
				IBindingTemplate newBindingTemplate = (IBindingTemplate) response.getBindingTemplates().elementAt(0);

				// Trace
				TraceUtils.traceInfo(Utils.getTrace(), "Published bindingTemplate successfully");
				TraceUtils.traceInfo(Utils.getTrace(), "bindingKey: " + newBindingTemplate.getBindingKey());
			}				
			catch (Exception e)
			{
				// Get the exception
				java.lang.Throwable exception = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e);
				TraceUtils.traceException(Utils.getTrace(), exception);
				// The message includes the service key, because the businessService saved just
				// before this call stays in the registry when the binding fails.
				throw new UDDIPublishException
					("Unable to publish bindingTemplate for serviceKey: " + serviceKey);
			}
		}

		/// <summary>
		/// This method deletes all businessServices of a business entity in the UDDI registry.
		/// </summary>
		/// <param name="connection">a UDDI connection</param>
		/// <returns>all is fine</returns>
		/// <exception cref="UDDIInquiryException">a UDDI inquiry went wrong</exception>
		/// <exception cref="UDDIAuthenticationException">the UDDI auth information is wrong</exception>
		/// <exception cref="UDDIPublishException">a UDDI publish went wrong</exception>
		public static void unpublishBusinessServices(Connection connection)
		{
			// Trace
			TraceUtils.traceInfo(Utils.getTrace(), "Unpublishing businessServices from the UDDI registry");

			// Find first all the businessServices belonging to the businessEntity
			java.util.Vector serviceKeys = connection.getInquiryProxy().getBusinessServiceKeys();
			// An empty key vector means no delete request is sent, and the method only logs a
			// warning.
			if(serviceKeys.size() > 0)
			{
				// Trace
				TraceUtils.traceInfo(Utils.getTrace(), 
					"Number of businessServices to delete: " + serviceKeys.size());

				// Send the request
				try
				{
					// All keys go in a single deleteService call, so the services are removed by
					// one request.
					IDispositionReport response = connection.getProxy().deleteService(connection.getAuthInfo(), serviceKeys);

					// Trace
					TraceUtils.traceInfo(Utils.getTrace(), 
						"Unpublished businessServices successfully");
				}
				catch (Exception e)
				{
					// Get the exception
					java.lang.Throwable exception = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e);
					TraceUtils.traceException(Utils.getTrace(), exception);
					throw new UDDIPublishException("Unable to unpublish businessServices");
				}
			}
			else
			{
				// Finding nothing to delete is not an error, so repeated calls are harmless.
				TraceUtils.traceWarning(Utils.getTrace(), "No businessService found in the UDDI registry");
			}
		}

		/// <summary>Deletes a businessService in the UDDI registry.</summary>
		/// <param name="connection">a UDDI connection</param>
		/// <param name="serviceKey">the businessService to be deleted key</param>
		/// <returns>all is fine</returns>
		/// <exception cref="UDDIPublishException">a UDDI publish went wrong</exception>
		public static void unpublishBusinessService(Connection connection, string serviceKey)
		{
			// Trace
			TraceUtils.traceInfo(Utils.getTrace(), "Unpublishing businessService from the UDDI registry");
			// The key is sent as is. It is not looked up first, so an unknown key fails in
			// deleteService and is reported as UDDIPublishException.
			TraceUtils.traceInfo(Utils.getTrace(), "serviceKey: " + serviceKey);

			// Send the request
			try
			{
				java.util.Vector serviceKeys = new java.util.Vector(1);
				serviceKeys.addElement(serviceKey);
				IDispositionReport response = connection.getProxy().deleteService(connection.getAuthInfo(), serviceKeys);

				// Trace
				TraceUtils.traceInfo(Utils.getTrace(), "Unpublished business service successfully");
			}
			catch (Exception e)
			{
				// Get the exception
				java.lang.Throwable exception = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e);
				TraceUtils.traceException(Utils.getTrace(), exception);
				throw new UDDIPublishException("Unable to unpublish businessService");
			}
		}
	}
}
