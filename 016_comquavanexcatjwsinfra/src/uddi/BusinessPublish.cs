namespace com.quavanex.catjwsinfra.uddi {
    using System;
    using java.io;
    using java.util;
    using com.quavanex.catjwsinfra;
    using com.quavanex.catjwsinfra.uddi;
    using com.quavanex.uddiitf;

    
    /// <summary>
    /// This class allows to publish BusinessEntity structures in
    /// UDDI registries.
    /// </summary>
    public sealed class BusinessPublish {
        /// <summary>
        /// Instantiates a BusinessPublish instance.
        /// </summary>
        private BusinessPublish () {}

        /// <summary>
        /// Publishes the UDDI businessEntity structure in the UDDI registry.
        /// </summary>
        /// <param name="connection">The connection to the UDDI registry.</param>
        /// <param name="overwrite">Whether to overwrite if the businessEntity look
        /// already published.</param>
        /// <exception cref="UDDIAuthenticationException">Thrown if there was a
        /// problem authenticating connection to the UDDI registry.</exception>
        /// <exception cref="UDDIPublishException">Thrown if there was a
        /// problem publishing the UDDI businessEntity.</exception>
        /// <exception cref="UDDIInquiryException">Thrown if there was a
        /// problem inquiring the UDDI registry.</exception>
        public static void publishBusiness(Connection connection, bool overwrite) {
            TraceUtils.traceInfo(Utils.getTrace(), "Publishing businessEntity in the UDDI registry");

            // Checks whether the businessEntity is already published
            String businessKey = null;
            // The inquiry proxy is called twice, so a change between the two calls can give a null
            // here.
            if (connection.getInquiryProxy().getBusinessEntityInfo() != null) {
                businessKey = connection.getInquiryProxy().getBusinessEntityInfo().getBusinessKey();
            }

            // When an entry already exists and overwrite is false, the method ends with nothing
            // sent to the registry.
            if (businessKey != null) {
                TraceUtils.traceInfo(Utils.getTrace(), "businessEntity already published");
                TraceUtils.traceInfo(Utils.getTrace(), "businessKey: " + businessKey);
                if (!overwrite) {
                    TraceUtils.traceInfo(Utils.getTrace(), "Existing businessEntity not overwritten");
                    return;
                }
                else {
                    TraceUtils.traceInfo(Utils.getTrace(), "Overwriting existing businessEntity");
                }
            }

            UddiFactory factory = connection.getFactory();

            IName businessName = factory.createName("Example Vendor", null);
            TraceUtils.traceInfo(Utils.getTrace(), "businessEntity name: " + "Example Vendor");
            Vector names = new Vector(1);
            names.addElement(businessName);

            IDescription businessDesc = factory.createDescription("Provider of CAA web services", null);
            TraceUtils.traceInfo(Utils.getTrace(), "Business description: " + "Provider of CAA web services");
            Vector descs = new Vector(1);
            descs.addElement(businessDesc);

            IKeyedReference defaultCategoryKeyedRef = Utils.getDefaultCategoryKeyedReference(connection);
            Vector categoryBag = new Vector(1);
            categoryBag.addElement(defaultCategoryKeyedRef);

            // Fills new businessEntity instance.
            IBusinessEntity businessEntity = factory.createBusinessEntity();
            businessEntity.setNames(names);
            businessEntity.setDescriptions(descs);
            businessEntity.setCategoryBag(categoryBag);
            // An existing key is reused so that an overwrite updates that entry; otherwise the
            // key is empty and a new entity is saved.
            businessEntity.setBusinessKey(businessKey != null ? businessKey : "");

            Vector businessEntities = new Vector(1);
            businessEntities.addElement(businessEntity);

            // Publishes businessEntity.
            try {
                IBusinessDetail businessDetail =
                    connection.getProxy().saveBusiness(connection.getAuthInfo(), businessEntities);
                // Only the first returned entity is logged, and an empty result throws and is
                // reported as a publish failure.
                IBusinessEntity savedBusiness = (IBusinessEntity) businessDetail.getBusinessEntities().elementAt(0);
                TraceUtils.traceInfo(Utils.getTrace(), "Published businessEntity successfully");
                TraceUtils.traceInfo(Utils.getTrace(), "businessKey: " + savedBusiness.getBusinessKey());
            }
            catch (java.lang.Throwable t) {
                TraceUtils.traceException(Utils.getTrace(), t);
                // The cause is only traced, not chained into the new exception.
                throw new UDDIPublishException("Unable to publish businessEntity");
            }
        }

        /// <summary>
        /// Unpublishes the UDDI businessEntity structure from the UDDI registry.
        /// </summary>
        /// <param name="connection">The connection to the UDDI registry.</param>
        /// <exception cref="UDDIAuthenticationException">Thrown if there was a
        /// problem authenticating connection to the UDDI registry.</exception>
        /// <exception cref="UDDIPublishException">Thrown if there was a
        /// problem publishing the UDDI businessEntity.</exception>
        /// <exception cref="UDDIInquiryException">Thrown if there was a
        /// problem inquiring the UDDI registry.</exception>
        public static void unpublishBusiness(Connection connection) {
            TraceUtils.traceInfo(Utils.getTrace(), "Unpublishing businessEntity from the UDDI registry");

            // Get businessKey.
            String businessKey = null;
            if (connection.getInquiryProxy().getBusinessEntityInfo() != null) {
                businessKey = connection.getInquiryProxy().getBusinessEntityInfo().getBusinessKey();
            }
            // A missing entry is logged as a warning, not thrown, so unpublishing twice is
            // harmless.
            if (businessKey != null) {
                TraceUtils.traceInfo(Utils.getTrace(), "businessKey: " + businessKey);

                // Deletes business.
                Vector businessKeys = new Vector(1);
                businessKeys.addElement(businessKey);

                try {
                    // The disposition report is not examined, so success depends only on no
                    // exception being thrown.
                    IDispositionReport dr =
                        connection.getProxy().deleteBusiness(connection.getAuthInfo(), businessKeys);
                    TraceUtils.traceInfo(Utils.getTrace(), "Unpublished businessEntity successfully");
                }
                catch (java.lang.Throwable t) {
                    TraceUtils.traceException(Utils.getTrace(), t);
                    throw new UDDIPublishException("Unable to unpublish businessEntity");
                }
            }
            else {
                TraceUtils.traceWarning(Utils.getTrace(), "businessEntity not found in the UDDI registry");
            }
        }
    }
}
