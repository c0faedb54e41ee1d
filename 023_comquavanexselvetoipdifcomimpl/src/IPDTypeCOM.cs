/*
 * Wraps a type COM object and exposes its property lookup and its attribute, group and page
 * collections as Java-style enumerations. Each COM call is timed through WebServiceProfiler under
 * this wrapper's client ID. A COMException becomes a PPRIPDException after the measurement is
 * marked failed. The public enumeration methods fetch the COM enumerator, then a matching toVector
 * overload drains it with repeated GetSingleNext calls until one returns null. Each item is
 * wrapped in a COM wrapper carrying this client ID, so the whole collection is read before the
 * caller sees its first element.
 */
using System;
using com.quavanex.selveto.ipdif;
using com.quavanex.selveto.pprwebbrowser.util;
using com.quavanex.selveto.pprwebbrowser.exception;
using EPCONFIGFACTORYCACHELib;
using System.Runtime.InteropServices;
namespace com.quavanex.selveto.ipdifcomimpl
{
	public class IPDTypeCOM: IPDBasicImplCOM,IPDType
	{
        private IEPType _type;

        public IPDTypeCOM(int clientID, IEPType type)
            : base(clientID)
		{
		    _type = type;
		}

        /// <summary>
        /// The key goes to the COM object unchanged, and its result is returned without conversion.
        /// </summary>
        public virtual Object getProperty(int key)
		{
            long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPType.Get");
            Boolean successfull = true;
		    try
		    {
		        return _type.GetProperty(key);
		    }
            catch (COMException ex)
            {
                successfull = false;
                throw new PPRIPDException(ex);
            }
            finally
            {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
            }
		}

        public virtual java.util.Enumeration getAttributeEnum()
		{
            // Draining happens here, so a COM error while reading surfaces from this call rather
            // than during iteration.
            return toVector(getAttributeEnumInternal()).elements();
		}

        public virtual java.util.Enumeration getGroupEnum()
		{
            return toVector(getGroupEnumInternal()).elements();
		}

        public virtual java.util.Enumeration getPageEnum()
		{
            return toVector(getPageEnumInternal()).elements();
		}

        /// <summary>
        /// The overload is chosen by the argument's static type, and a null enumerator yields an
        /// empty vector. Reading stops at the first null from GetSingleNext. A failure partway
        /// through discards the items already read, because the exception leaves the method.
        /// </summary>
        private java.util.Vector toVector(IEPAttributeEnum attributes)
		{
            java.util.Vector result = new java.util.Vector();
            if (!(attributes == null))
            {
                IEPAttribute attribute = getNextAttribute(attributes);
                while (!(attribute == null))
                {
                    result.addElement(new IPDAttributeCOM(this.getClientID(), attribute));
                    attribute = getNextAttribute(attributes);
                }
			}
            return result;
		}

        /// <summary>
        /// Measured apart from the per-item fetches: an enumeration of n attributes records one
        /// GetAttributeEnum measurement and n + 1 GetSingleNext measurements, the last returning
        /// null.
        /// </summary>
        private IEPAttributeEnum getAttributeEnumInternal()
		{
            long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPType.GetAttributeEnum");
            Boolean successfull = true;
		    try
		    {
		        return _type.GetAttributeEnum();
		    }
		    catch (COMException ex)
		    {
                successfull = false;
		        throw new PPRIPDException(ex);
		    }
		    finally
		    {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
		    }
		}

        /// <summary>
        /// A null return is not an error here; it ends the loop in toVector and the measurement
        /// still counts as successful.
        /// </summary>
        private IEPAttribute getNextAttribute(IEPAttributeEnum attributes)
		{
            long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPAttributeEnum.GetSingleNext");
            Boolean successfull = true;
		    try
		    {
                return attributes.GetSingleNext();
		    }
		    catch (COMException ex)
		    {
                successfull = false;
		        throw new PPRIPDException(ex);
		    }
		    finally
		    {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
		    }
		}

        /// <summary>
        /// Same draining pattern as the attribute overload, wrapping each item in IPDGroupCOM.
        /// </summary>
        private java.util.Vector toVector(IEPGroupEnum groups)
		{
            java.util.Vector result = new java.util.Vector();
            if (!(groups == null))
            {
                IEPGroup group = getNextGroup(groups);
                while (!(group == null))
                {
                    result.addElement(new IPDGroupCOM(this.getClientID(), group));
                    group = getNextGroup(groups);
                }
			}
            return result;
		}

        /// <summary>
        /// Measured under its own label, separately from the per-group fetches that follow.
        /// </summary>
        private IEPGroupEnum getGroupEnumInternal()
		{
            long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPType.GetGroupEnum");
            Boolean successfull = true;
		    try
		    {
		        return _type.GetGroupEnum();
		    }
		    catch (COMException ex)
		    {
                successfull = false;
		        throw new PPRIPDException(ex);
		    }
		    finally
		    {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
		    }
		}

        private IEPGroup getNextGroup(IEPGroupEnum groups)
		{
            long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPGroupEnum.GetSingleNext");
            Boolean successfull = true;
		    try
		    {
		        return groups.GetSingleNext();
		    }
		    catch (COMException ex)
		    {
                successfull = false;
		        throw new PPRIPDException(ex);
		    }
		    finally
		    {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
		    }
		}

        /// <summary>
        /// Same draining pattern, wrapping each item in IPDPageCOM.
        /// </summary>
        private java.util.Vector toVector(IEPPageEnum pages)
		{
            java.util.Vector result = new java.util.Vector();
            if (!(pages == null))
            {
                IEPPage page = getNextPage(pages);
                while (!(page == null))
                {
                    result.addElement(new IPDPageCOM(this.getClientID(), page));
                    page = getNextPage(pages);
                }
			}
            return result;
		}

        private IEPPageEnum getPageEnumInternal()
		{
            long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPType.GetPageEnum");
            Boolean successfull = true;
		    try
		    {
		        return _type.GetPageEnum();
		    }
		    catch (COMException ex)
		    {
                successfull = false;
		        throw new PPRIPDException(ex);
		    }
		    finally
		    {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
		    }
		}

        /// <summary>
        /// As with the other fetches, a null result marks the end of the pages, not a failure.
        /// </summary>
        private IEPPage getNextPage(IEPPageEnum pages)
		{
            long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPPageEnum.GetSingleNext");
            Boolean successfull = true;
		    try
		    {
		        return pages.GetSingleNext();
		    }
		    catch (COMException ex)
		    {
                successfull = false;
		        throw new PPRIPDException(ex);
		    }
		    finally
		    {
                WebServiceProfiler.getInstance().endIPDMeasurement(this.getClientID(), begin, successfull);
		    }
		}
	}
}
