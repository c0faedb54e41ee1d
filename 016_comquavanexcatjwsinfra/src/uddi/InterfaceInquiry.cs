/*
 * Looks up WSDL portType and binding tModels in a UDDI registry through the connection's proxy.
 * Private helpers build category bags of keyed references from Utils: the default category plus a
 * WSDL entity type of "portType" or "binding", and for bindings optionally a reference to a
 * portType tModelKey. The public finders pass these bags to findTModel, either with a name or with
 * none, and always with an int.MaxValue limit. The get...Detail methods then turn the returned
 * tModelInfo keys into full tModels with getTModelDetail. Registry failures are traced and
 * rethrown as UDDIInquiryException; single-result lookups return null when nothing matches and
 * throw when more than one match comes back.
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
    /// Holds only static members, and the private constructor keeps it from being instantiated.
    /// </summary>
    public sealed class InterfaceInquiry
    {
        
        private InterfaceInquiry()
        {
            
        }

        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        private static Vector computePortTypeCategoryBag(Connection connection)
        {
            // Builds the two-entry bag that marks a tModel as a WSDL portType; the finders send it
            // to findTModel as the category filter.
            IKeyedReference kr1 = Utils.getDefaultCategoryKeyedReference(connection);
            IKeyedReference kr2 = Utils.getWSDLEntityTypeKeyedReference(connection, "portType");
            Vector categoryBag = new Vector(2);
            categoryBag.addElement(kr1);
            categoryBag.addElement(kr2);
            return categoryBag;
        }

        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        private static Vector computeBindingCategoryBag(Connection connection)
        {
            // Same as the portType bag but with the entity type "binding"; the three-argument
            // overload extends the vector this returns.
            IKeyedReference kr1 = Utils.getDefaultCategoryKeyedReference(connection);
            IKeyedReference kr2 = Utils.getWSDLEntityTypeKeyedReference(connection, "binding");
            Vector categoryBag = new Vector(2);
            categoryBag.addElement(kr1);
            categoryBag.addElement(kr2);
            return categoryBag;
        }

        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        private static Vector computeBindingCategoryBag(Connection connection, string portTypeTModelKey)
        {
            // Starts from the two-entry binding bag and appends a reference to the given portType
            // tModelKey, giving three entries, so the search is narrowed to bindings tied to that
            // portType.
            Vector l_categoryBag = computeBindingCategoryBag(connection);
            IKeyedReference l_portTypeRef = Utils.getWSDLPortTypeKeyedReference(connection, portTypeTModelKey);
            l_categoryBag.addElement(l_portTypeRef);
            return l_categoryBag;
        }
        
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        public static ITModelInfo findPortTypeTModel(Connection connection, string portTypeLocalName)
        {
            // Empty default so the size checks below always have a vector; a successful call
            // replaces it, and on failure the method throws instead.
            Vector tModels = new Vector(0);
            try
            {
                // The bag is built inside the try, so failures from Utils are also reported as
                // UDDIInquiryException with this message.
                Vector categoryBag = computePortTypeCategoryBag(connection);
                // Searches by local name within the portType bag, with int.MaxValue as the result
                // limit so the count check below sees every match the registry returns.
                ITModelList tModelList = connection.getProxy().findTModel(portTypeLocalName, categoryBag, null, null, int.MaxValue);
                tModels = tModelList.getTModelInfos();
            }
            catch (System.Exception l_e)
            {
                // The original cause is not chained into the new exception, so only the trace keeps it.
                TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                throw new UDDIInquiryException("Unable to fetch portType tModel information for name: " + portTypeLocalName);
            }
            ITModelInfo tModelInfo = null;
            // Zero matches leave null, one match is returned, and two or more throw, so callers
            // must check the result for null.
            if (tModels.size() == 1)
            {
                tModelInfo = (ITModelInfo) tModels.elementAt(0);
            }
            else if (tModels.size() > 1)
            {
                throw new UDDIInquiryException("A duplicate portType tModel has been found for name: " + portTypeLocalName);
            }
            return tModelInfo;
        }

        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        public static ITModelInfo findBindingTModel(Connection connection, string bindingLocalName)
        {
            Vector tModels = new Vector(0);
            try
            {
                // Same flow as findPortTypeTModel but filtered with the binding bag; the result is
                // null, a single info, or an exception for duplicates.
                Vector categoryBag = computeBindingCategoryBag(connection);
                ITModelList tModelList = connection.getProxy().findTModel(bindingLocalName, categoryBag, null, null, int.MaxValue);
                tModels = tModelList.getTModelInfos();
            }
            catch (System.Exception l_e)
            {
                TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                throw new UDDIInquiryException("Unable to fetch binding tModel information for name: " + bindingLocalName);
            }
            ITModelInfo tModelInfo = null;
            if (tModels.size() == 1)
            {
                tModelInfo = (ITModelInfo) tModels.elementAt(0);
            }
            else if (tModels.size() > 1)
            {
                throw new UDDIInquiryException("A duplicate binding tModel has been found for name: " + bindingLocalName);
            }
            return tModelInfo;
        }
        
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        public static Vector findPortTypeTModels(Connection connection)
        {
            Vector tModels = new Vector(0);
            try
            {
                Vector categoryBag = computePortTypeCategoryBag(connection);
                // A null name lists every tModel in the portType bag instead of one name; the raw
                // list is returned, possibly empty, with no duplicate check.
                ITModelList tModelList = connection.getProxy().findTModel(null, categoryBag, null, null, int.MaxValue);
                tModels = tModelList.getTModelInfos();
            }
            catch (System.Exception l_e)
            {
                TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                throw new UDDIInquiryException("Unable to fetch portType tModels information");
            }
            return tModels;
        }
        
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        public static Vector findBindingTModels(Connection connection)
        {
            Vector tModels = new Vector(0);
            try
            {
                Vector categoryBag = computeBindingCategoryBag(connection);
                // Lists all binding tModels; the result may be empty and holds tModelInfo
                // summaries, not full tModels.
                ITModelList tModelList = connection.getProxy().findTModel(null, categoryBag, null, null, int.MaxValue);
                tModels = tModelList.getTModelInfos();
            }
            catch (System.Exception l_e)
            {
                TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                throw new UDDIInquiryException("Unable to fetch binding tModels information");
            }
            return tModels;
        }

        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        public static ITModel getPortTypeTModelDetail(Connection connection, string portTypeTModelKey)
        {
            Vector tModels = new Vector(0);
            try
            {
                // getTModelDetail takes a vector of keys, so the single key is wrapped in a
                // one-element vector.
                Vector tModelKeys = new Vector(1);
                tModelKeys.addElement(portTypeTModelKey);
                ITModelDetail tModelDetail = connection.getProxy().getTModelDetail(tModelKeys);
                tModels = tModelDetail.getTModels();
            }
            catch (System.Exception l_e)
            {
                TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                throw new UDDIInquiryException("Unable to fetch portType tModel information for tModelKey: " + portTypeTModelKey);
            }
            ITModel tModel = null;
            // Null when the registry returns no tModel for the key, the single tModel otherwise;
            // more than one result raises UDDIInquiryException.
            if (tModels.size() == 1)
            {
                tModel = (ITModel) tModels.elementAt(0);
            }
            else if (tModels.size() > 1)
            {
                throw new UDDIInquiryException("A duplicate portType tModel has been found for tModelKey: " + portTypeTModelKey);
            }
            return tModel;
        }
        
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        public static ITModel getBindingTModelDetail(Connection connection, string portTypeTModelKey)
        {
            // Built before the try, so an exception from Utils here reaches the caller without the
            // wrapping below.
            Vector categoryBag = computeBindingCategoryBag(connection, portTypeTModelKey);
            Vector tModels = new Vector(0);
            try
            {
                // First step: find the binding tModelInfo whose bag references the portType key.
                ITModelList tModelList = connection.getProxy().findTModel(null, categoryBag, null, null, int.MaxValue);
                tModels = tModelList.getTModelInfos();
            }
            catch (System.Exception l_e)
            {
                TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                throw new UDDIInquiryException("Unable to fetch binding tModel information for portType tModelKey: " + portTypeTModelKey);
            }
            ITModel tModel = null;
            if (tModels.size() == 1)
            {
                // Second step, only on exactly one match: its key is fetched with getTModelDetail
                // so the full tModel is returned rather than the info summary.
                ITModelInfo tModelInfo = (ITModelInfo) tModels.elementAt(0);
                string bindingTModelKey = tModelInfo.getTModelKey();
                Vector tModelKeys = new Vector(1);
                tModelKeys.addElement(bindingTModelKey);
                try
                {
                    ITModelDetail tModelDetail = connection.getProxy().getTModelDetail(tModelKeys);
                    Vector tModelDetailVector = tModelDetail.getTModels();
                    if (tModelDetailVector.size() == 1)
                    {
                        tModel = (ITModel) tModelDetailVector.elementAt(0);
                    }
                    else if (tModelDetailVector.size() > 1)
                    {
                        throw new UDDIInquiryException("A duplicate binding tModel has been found for binding tModelKey: " + bindingTModelKey);
                    }
                }
                catch (System.Exception l_e)
                {
                    TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                    throw new UDDIInquiryException("Unable to fetch binding tModel information for binding tModelKey: " + bindingTModelKey);
                }
            }
            else if (tModels.size() > 1)
            {
                // Several bindings referencing the same portType are treated as an error rather
                // than picking one.
                throw new UDDIInquiryException("A duplicate binding tModel has been found for portType tModelKey: " + portTypeTModelKey);
            }
            // Returns null when no binding references the portType key.
            return tModel;
        }
        
        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        public static Vector getPortTypeTModelDetails(Connection connection)
        {
            // Two registry calls: list the portType infos, then fetch full details for all their
            // keys in one getTModelDetail request. Failures in the first call surface with
            // findPortTypeTModels' message.
            Vector tModels = findPortTypeTModels(connection);
            Vector tModelKeys = new Vector(tModels.size());
            for (int l_i = 0; l_i < tModels.size(); l_i++)
            {
                ITModelInfo l_tModelInfo = (ITModelInfo) tModels.elementAt(l_i);
                string l_tModelKey = l_tModelInfo.getTModelKey();
                tModelKeys.addElement(l_tModelKey);
            }
            Vector tModelDetailVector = new Vector(0);
            // With no portType tModels the detail call is skipped and an empty vector is returned.
            if (tModels.size() > 0)
            {
                try
                {
                    ITModelDetail tModelDetail = connection.getProxy().getTModelDetail(tModelKeys);
                    tModelDetailVector = tModelDetail.getTModels();
                }
                catch (System.Exception l_e)
                {
                    TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                    throw new UDDIInquiryException("Unable to fetch portType tModels information");
                }
            }
            return tModelDetailVector;
        }

        /// <exception cref="com.quavanex.catjwsinfra.uddi.UDDIInquiryException">
        /// </exception>
        public static Vector getBindingTModels(Connection connection)
        {
            // Same two-step pattern as getPortTypeTModelDetails, applied to binding tModels.
            Vector tModels = findBindingTModels(connection);
            Vector tModelKeys = new Vector(tModels.size());
            for (int i = 0; i < tModels.size(); i++)
            {
                ITModelInfo tModelInfo = (ITModelInfo) tModels.elementAt(i);
                string tModelKey = tModelInfo.getTModelKey();
                tModelKeys.addElement(tModelKey);
            }
            Vector tModelDetailVector = new Vector(0);
            // With no keys found, an empty vector is returned without a second registry call.
            if (tModelKeys.size() > 0)
            {
                try
                {
                    ITModelDetail tModelDetail = connection.getProxy().getTModelDetail(tModelKeys);
                    tModelDetailVector = tModelDetail.getTModels();
                }
                catch (UddiException l_e)
                {
                    // Only UddiException is caught and traced here; any other exception type from
                    // the detail call is not converted to UDDIInquiryException.
                    TraceUtils.traceException(Utils.getTrace(), ThrowableWrapper.wrapThrowable(l_e));
                    throw new UDDIInquiryException("Unable to fetch binding tModels information");
                }
            }
            return tModelDetailVector;
        }
    }
}
