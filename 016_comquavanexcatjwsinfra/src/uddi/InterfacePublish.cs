/*
 * Publishes and removes WSDL portType and binding tModels in a UDDI registry. Each publish method
 * first asks the inquiry proxy for an existing key by name, returns early when one exists and
 * overwrite is false, and otherwise builds a tModel with an overview document URL and a category
 * bag, then saves it with the connection's auth info. The binding bag needs the portType tModelKey
 * from the registry, so a portType tModel must be published before its binding. Unpublish methods
 * delete either every key the inquiry proxy lists or one given key, and registry failures are
 * traced and rethrown as UDDIPublishException.
 */
using com.quavanex.uddiitf;
using com.ms.vjsharp.lang;
using com.ms.vjsharp.util;
using System;
using java.lang;
using java.util;

namespace com.quavanex.catjwsinfra.uddi
{
    /// <summary>
    /// Holds only static members, and the private constructor blocks instances.
    /// </summary>
    public sealed class InterfacePublish
    {
        
        private InterfacePublish()
        {
            
        }

        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        private static Vector computePortTypeTModelCategoryBag(Connection connection, string portTypeNamespace)
        {
            // Three entries: default category, WSDL entity type "portType", and the portType's XML
            // namespace.
            IKeyedReference kr1 = Utils.getDefaultCategoryKeyedReference(connection);
            IKeyedReference kr2 = Utils.getWSDLEntityTypeKeyedReference(connection, "portType");
            IKeyedReference kr3 = Utils.getXMLNamespaceKeyedReference(connection, portTypeNamespace);
            Vector categoryBag = new Vector(3);
            categoryBag.addElement(kr1);
            categoryBag.addElement(kr2);
            categoryBag.addElement(kr3);
            return categoryBag;
        }

        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        private static Vector computeBindingTModelCategoryBag(Connection connection, string portTypeLocalName, string portTypeNamespace)
        {
            // Seven entries in a fixed order: default category, entity type "binding", the
            // portType key, the UDDI type "wsdlSpec", SOAP protocol, HTTP transport and the XML
            // namespace.
            IKeyedReference kr1 = Utils.getDefaultCategoryKeyedReference(connection);
            IKeyedReference kr2 = Utils.getWSDLEntityTypeKeyedReference(connection, "binding");
            // The portType key is read from the registry by local name at publish time, so this
            // bag can only be built once the portType tModel has been saved.
            string portTypeTModelKey = connection.getInquiryProxy().getPortTypeTModelKey(portTypeLocalName);
            if (portTypeTModelKey == null)
            {
                // Thrown outside any try in publishBindingTModel, so it reaches that method's
                // caller as UDDIInquiryException rather than UDDIPublishException.
                throw new UDDIInquiryException("Unable to retrieve portType tModelKey for name: " + portTypeLocalName);
            }
            IKeyedReference kr3 = Utils.getWSDLPortTypeKeyedReference(connection, portTypeTModelKey);
            IKeyedReference kr4 = Utils.getUDDITypesKeyedReference(connection, "wsdlSpec");
            IKeyedReference kr5 = Utils.getSoapProtocolKeyedReference(connection);
            IKeyedReference kr6 = Utils.getHTTPTransportKeyedReference(connection);
            IKeyedReference kr7 = Utils.getXMLNamespaceKeyedReference(connection, portTypeNamespace);
            Vector categoryBag = new Vector(7);
            categoryBag.addElement(kr1);
            categoryBag.addElement(kr2);
            categoryBag.addElement(kr3);
            categoryBag.addElement(kr4);
            categoryBag.addElement(kr5);
            categoryBag.addElement(kr6);
            categoryBag.addElement(kr7);
            return categoryBag;
        }
        
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIAuthenticationException">
        /// </exception>
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIPublishException">
        /// </exception>
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        public static void publishPortTypeTModel(Connection connection, bool overwrite, string portTypeLocalName, string portTypeNamespace, string wsdlInterfDocUrl)
        {
            TraceUtils.traceInfo(Utils.getTrace(), "Publishing portType tModel in the UDDI registry");
            TraceUtils.traceInfo(Utils.getTrace(), "tModel name: " + portTypeLocalName);
            // A non-null key decides between skipping and overwriting; a null key means a new
            // tModel will be created.
            string portTypeTModelKey = connection.getInquiryProxy().getPortTypeTModelKey(portTypeLocalName);
            if (portTypeTModelKey != null)
            {
                TraceUtils.traceInfo(Utils.getTrace(), "portType tModel already published");
                TraceUtils.traceInfo(Utils.getTrace(), "tModelKey: " + portTypeTModelKey);
                if (!overwrite)
                {
                    TraceUtils.traceInfo(Utils.getTrace(), "Existing portType tModel not overwritten");
                    // Returning here leaves the registry unchanged and makes no save call.
                    return;
                }
                else
                {
                    TraceUtils.traceInfo(Utils.getTrace(), "Overwriting existing portType tModel");
                }
            }
            UddiFactory l_factory = connection.getFactory();
            // The tModel is named by the same local name that the key lookup above searched for.
            ITModel l_tModel = l_factory.createTModel(portTypeLocalName);
            // An empty key asks the registry to create a new tModel. With overwrite set, the
            // existing key is reused, so the earlier tModel is replaced by this save.
            l_tModel.setTModelKey(portTypeTModelKey != null ? portTypeTModelKey : "");
            IOverviewDoc overviewDoc = l_factory.createOverviewDoc();
            overviewDoc.setOverviewURL(wsdlInterfDocUrl);
            TraceUtils.traceInfo(Utils.getTrace(), "overviewDoc URL: " + wsdlInterfDocUrl);
            l_tModel.setOverviewDoc(overviewDoc);
            // The bag is computed before the try, so a failure here propagates as thrown and is
            // not turned into UDDIPublishException.
            Vector l_categoryBag = computePortTypeTModelCategoryBag(connection, portTypeNamespace);
            l_tModel.setCategoryBag(l_categoryBag);
            ITModelDetail l_tModelDetail = null;
            try
            {
                Vector l_tModelDetailVector = new Vector(1);
                l_tModelDetailVector.addElement(l_tModel);
                // saveTModel receives a one-element vector and returns the saved tModels; the
                // first one carries the key the registry assigned or kept.
                l_tModelDetail = connection.getProxy().saveTModel(connection.getAuthInfo(), l_tModelDetailVector);
                // If the reply holds no tModel, elementAt fails and the catch below reports it as
                // a publish failure.
                ITModel l_tModel1 = (ITModel) l_tModelDetail.getTModels().elementAt(0);
                TraceUtils.traceInfo(Utils.getTrace(), "Published portType tModel successfully");
                TraceUtils.traceInfo(Utils.getTrace(), "tModelKey: " + l_tModel1.getTModelKey());
            }
            catch (System.Exception l_e)
            {
                TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                // Any failure from the save or from reading its reply ends up here as
                // UDDIPublishException.
                throw new UDDIPublishException("Unable to publish portType tModel");
            }
        }
        
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIAuthenticationException">
        /// </exception>
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIPublishException">
        /// </exception>
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        public static void publishBindingTModel(Connection connection, bool overwrite, string portTypeLocalName, string portTypeNamespace, string wsdlInterfDocUrl)
        {
            TraceUtils.traceInfo(Utils.getTrace(), "Publishing binding tModel in the UDDI registry");
            // The binding name is derived from the portType local name by Utils, and this derived
            // name is used for both the existing-key lookup and the new tModel.
            string bindingLocalName = Utils.getBindingLocalName(portTypeLocalName);
            TraceUtils.traceInfo(Utils.getTrace(), "tModel name: " + bindingLocalName);
            string bindingTModelKey = connection.getInquiryProxy().getBindingTModelKey(bindingLocalName);
            if (bindingTModelKey != null)
            {
                TraceUtils.traceInfo(Utils.getTrace(), "binding tModel already published");
                TraceUtils.traceInfo(Utils.getTrace(), "tModelKey: " + bindingTModelKey);
                if (!overwrite)
                {
                    TraceUtils.traceInfo(Utils.getTrace(), "Existing binding tModel not overwritten");
                    return;
                }
                else
                {
                    TraceUtils.traceInfo(Utils.getTrace(), "Overwriting existing binding tModel");
                }
            }
            UddiFactory l_factory = connection.getFactory();
            ITModel l_tModel = l_factory.createTModel(bindingLocalName);
            // Same key rule as for the portType tModel: empty for a new binding, the existing key
            // when overwriting.
            l_tModel.setTModelKey(bindingTModelKey != null ? bindingTModelKey : "");
            IOverviewDoc overviewDoc = l_factory.createOverviewDoc();
            TraceUtils.traceInfo(Utils.getTrace(), "overviewDoc URL: " + wsdlInterfDocUrl);
            // The binding tModel points to the same WSDL interface document URL that the caller
            // passes for the portType.
            overviewDoc.setOverviewURL(wsdlInterfDocUrl);
            l_tModel.setOverviewDoc(overviewDoc);
            // Requires the portType to be registered already; if it is not, UDDIInquiryException
            // is thrown before anything is saved.
            Vector l_categoryBag = computeBindingTModelCategoryBag(connection, portTypeLocalName, portTypeNamespace);
            l_tModel.setCategoryBag(l_categoryBag);
            ITModelDetail l_tModelDetail = null;
            try
            {
                Vector l_tModelDetailVector = new Vector(1);
                l_tModelDetailVector.addElement(l_tModel);
                // Saved with the connection's auth info, like the portType save.
                l_tModelDetail = connection.getProxy().saveTModel(connection.getAuthInfo(), l_tModelDetailVector);
                ITModel l_tModel1 = (ITModel) l_tModelDetail.getTModels().elementAt(0);
                TraceUtils.traceInfo(Utils.getTrace(), "Published binding tModel successfully");
                TraceUtils.traceInfo(Utils.getTrace(), "tModelKey: " + l_tModel1.getTModelKey());
            }
            catch (System.Exception l_e)
            {
                TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                throw new UDDIPublishException("Unable to publish binding tModel");
            }
        }

        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIAuthenticationException">
        /// </exception>
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIPublishException">
        /// </exception>
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        public static void unpublishPortTypeTModels(Connection connection)
        {
            TraceUtils.traceInfo(Utils.getTrace(), "Unpublishing portType tModels from the UDDI registry");
            // All listed portType keys are deleted together in one deleteTModel call rather than
            // one call per key.
            Vector tModelKeys = connection.getInquiryProxy().getPortTypeTModelKeys();
            // An empty key list only logs a warning and makes no registry call.
            if (tModelKeys.size() > 0)
            {
                TraceUtils.traceInfo(Utils.getTrace(), "Number of portType tModels to delete: " + tModelKeys.size());
                try
                {
                    // A failure for the batch is reported as one UDDIPublishException, with no
                    // per-key result.
                    IDispositionReport disposition = connection.getProxy().deleteTModel(connection.getAuthInfo(), tModelKeys);
                    TraceUtils.traceInfo(Utils.getTrace(), "Unpublished portType tModels successfully");
                }
                catch (System.Exception l_e)
                {
                    TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                    throw new UDDIPublishException("Unable to unpublish portType tModels");
                }
            }
            else
            {
                TraceUtils.traceWarning(Utils.getTrace(), "No portType tModel found in the UDDI registry");
            }
        }

        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIAuthenticationException">
        /// </exception>
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIPublishException">
        /// </exception>
        public static void unpublishBindingTModels(Connection connection)
        {
            TraceUtils.traceInfo(Utils.getTrace(), "Unpublishing binding tModels from the UDDI registry");
            // Same batch-delete pattern as unpublishPortTypeTModels, applied to the binding keys
            // from the inquiry proxy.
            Vector tModelKeys = connection.getInquiryProxy().getBindingTModelKeys();
            if (tModelKeys.size() > 0)
            {
                TraceUtils.traceInfo(Utils.getTrace(), "Number of binding tModels to delete: " + tModelKeys.size());
                try
                {
                    IDispositionReport disposition = connection.getProxy().deleteTModel(connection.getAuthInfo(), tModelKeys);
                    TraceUtils.traceInfo(Utils.getTrace(), "Unpublished binding tModels successfully");
                }
                catch (System.Exception l_e)
                {
                    TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                    throw new UDDIPublishException("Unable to unpublish binding tModels");
                }
            }
            else
            {
                // Nothing to delete, so only a warning is traced and no exception is raised.
                TraceUtils.traceWarning(Utils.getTrace(), "No binding tModel found in the UDDI registry");
            }
        }

        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIPublishException">
        /// </exception>
        public static void unpublishPortTypeTModel(Connection connection, string portTypeTModelKey)
        {
            // The given key is sent straight to deleteTModel with no lookup first, and any error
            // from the registry becomes UDDIPublishException.
            TraceUtils.traceInfo(Utils.getTrace(), "Unpublishing portType tModel from the UDDI registry");
            TraceUtils.traceInfo(Utils.getTrace(), "portTypeTModelKey: " + portTypeTModelKey);
            try
            {
                Vector l_tModelkeyVector = new Vector(1);
                // Wrapped in a one-element vector because deleteTModel takes a list of keys.
                l_tModelkeyVector.addElement(portTypeTModelKey);
                IDispositionReport disposition = connection.getProxy().deleteTModel(connection.getAuthInfo(), l_tModelkeyVector);
                TraceUtils.traceInfo(Utils.getTrace(), "Unpublished portType tModel successfully");
            }
            catch (System.Exception l_e)
            {
                TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                throw new UDDIPublishException("Unable to unpublish portType tModel");
            }
        }

        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIPublishException">
        /// </exception>
        public static void unpublishBindingTModel(Connection connection, string bindingTModelKey)
        {
            // Binding counterpart of unpublishPortTypeTModel: the key is sent unchanged in a
            // one-element vector with the connection's auth info.
            TraceUtils.traceInfo(Utils.getTrace(), "Unpublishing binding tModel from UDDI registry");
            TraceUtils.traceInfo(Utils.getTrace(), "bindingTModelKey: " + bindingTModelKey);
            try
            {
                Vector l_tModelkeyVector = new Vector(1);
                l_tModelkeyVector.addElement(bindingTModelKey);
                IDispositionReport disposition = connection.getProxy().deleteTModel(connection.getAuthInfo(), l_tModelkeyVector);
                TraceUtils.traceInfo(Utils.getTrace(), "Unpublished binding tModel successfully");
            }
            catch (System.Exception l_e)
            {
                TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                // Errors in authentication and in the delete itself both end up as this one
                // UDDIPublishException.
                throw new UDDIPublishException("Unable to unpublish binding tModel");
            }
        }
    }
}
