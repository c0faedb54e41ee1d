using System;
using com.quavanex.selveto.ipdif;
using com.quavanex.selveto.pprwebbrowser.util;
using com.quavanex.selveto.pprwebbrowser.exception;
using EPCONFIGFACTORYCACHELib;
using System.Runtime.InteropServices;
namespace com.quavanex.selveto.ipdifcomimpl
{
	/// <summary>
	/// Exposes an IEPType's property, attributes, groups and pages to the ipdif layer. Every
	/// wrapper created here receives this object's client ID.
	/// </summary>
	public class IPDTypeCOM: IPDBasicImplCOM,IPDType
	{
        private IEPType _type;

        public IPDTypeCOM(int clientID, IEPType type)
            : base(clientID)
		{
		    _type = type;
		}

        /// <summary>
        /// The key is passed straight to IEPType.GetProperty. The measurement label is
        /// "IEPType.Get", not the method name.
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

        /// <summary>
        /// The whole COM enumeration is read into a Vector before returning. Server errors
        /// therefore surface here, not while the caller iterates.
        /// </summary>
        public virtual java.util.Enumeration getAttributeEnum()
		{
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
        /// A null enumeration yields an empty vector. Reading stops at the first null from
        /// GetSingleNext. Each GetSingleNext is timed separately, so n attributes produce n + 1
        /// measurements.
        /// </summary>
        private java.util.Vector toVector(IEPAttributeEnum enum1)
		{
            java.util.Vector result = new java.util.Vector();
            if (!(enum1 == null))
            {
                IEPAttribute ddas = getNextAttribute(enum1);
                while (!(ddas == null))
                {
                    // Each COM attribute is wrapped so callers only see the ipdif types.
                    result.addElement(new IPDAttributeCOM(this.getClientID(), ddas));
                    ddas = getNextAttribute(enum1);
                }
			}
            return result;
		}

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

        private IEPAttribute getNextAttribute(IEPAttributeEnum enum1)
		{
            long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPAttributeEnum.GetSingleNext");
            Boolean successfull = true;
		    try
		    {
                return enum1.GetSingleNext();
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
        /// Same rules as the attribute overload: null gives an empty vector, and reading stops at
        /// the first null group.
        /// </summary>
        private java.util.Vector toVector(IEPGroupEnum enum1)
		{
            java.util.Vector result = new java.util.Vector();
            if (!(enum1 == null))
            {
                IEPGroup group = getNextGroup(enum1);
                while (!(group == null))
                {
                    result.addElement(new IPDGroupCOM(this.getClientID(), group));
                    group = getNextGroup(enum1);
                }
			}
            return result;
		}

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

        private IEPGroup getNextGroup(IEPGroupEnum enum1)
		{
            long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPGroupEnum.GetSingleNext");
            Boolean successfull = true;
		    try
		    {
		        return enum1.GetSingleNext();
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
        /// Same rules as the attribute overload: null gives an empty vector, and reading stops at
        /// the first null page.
        /// </summary>
        private java.util.Vector toVector(IEPPageEnum enum1)
		{
            java.util.Vector result = new java.util.Vector();
            if (!(enum1 == null))
            {
                IEPPage page = getNextPage(enum1);
                while (!(page == null))
                {
                    result.addElement(new IPDPageCOM(this.getClientID(), page));
                    page = getNextPage(enum1);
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

        private IEPPage getNextPage(IEPPageEnum enum1)
		{
            long begin = WebServiceProfiler.getInstance().beginIPDMeasurement(this.getClientID(), "IEPPageEnum.GetSingleNext");
            Boolean successfull = true;
		    try
		    {
		        return enum1.GetSingleNext();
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
