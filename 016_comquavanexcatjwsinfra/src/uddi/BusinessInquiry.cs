namespace com.quavanex.catjwsinfra.uddi {
    using java.io;
    using java.util;
    using com.quavanex.catjwsinfra;
    using com.quavanex.uddiitf;

    /// <summary>
    /// This class allows to inquire a UDDI registry
    /// regarding the BusinessEntity structure.
    /// </summary>
    public sealed class BusinessInquiry {
        /// <summary>
        /// Instantiates a BusinessInquiry instance.
        /// </summary>
        private BusinessInquiry () {}

        /// <summary>
        /// Finds the UDDI businessEntity structure in the UDDI registry.
        /// </summary>
        /// <param name="connection">The connection to the UDDI registry.</param>
        /// <returns>The BusinessEntity instance or <code>null</code>
        /// if not found.</returns>
        /// <exception cref="UDDIInquiryException">Thrown if there was a
        /// problem inquiring the UDDI registry.</exception>
        public static IBusinessInfo findBusiness(Connection connection) {

            // Set search criteria
            Vector names = new Vector(1);
            // The lookup is by this fixed name together with the default category, so both must
            // match what publishBusiness writes.
            names.addElement(connection.getFactory().createName("Example Vendor", null));
            IKeyedReference defaultCategoryKeyedRef = Utils.getDefaultCategoryKeyedReference(connection);
            Vector categoryBag = new Vector(1);
            categoryBag.addElement(defaultCategoryKeyedRef);

            // Find business entity
            Vector businessInfos=new Vector(0);
            try {
                IBusinessList bl = 
                connection.getProxy().findBusiness(
                    names,
                    null,
                    null,
                    categoryBag,
                    null,
                    null,
                    int.MaxValue);
                businessInfos = bl.getBusinessInfos();
            }
            catch (java.lang.Throwable t) {
                TraceUtils.traceException(Utils.getTrace(), t);
                // The original throwable is only traced, not chained into the new exception.
                throw new UDDIInquiryException("Unable to fetch businessEntity information for name: " + "Example Vendor");
            }

            IBusinessInfo info = null;
            // No match returns null. More than one match is treated as an error, not as a choice
            // between them.
            if (businessInfos.size() == 1) {
                info = (IBusinessInfo) businessInfos.elementAt(0);
            }
            else if (businessInfos.size() > 1) {
                throw new UDDIInquiryException("A duplicate businessEntity structure has been found for the name: " + "Example Vendor");
            }

            return info;
        }
    }
}
