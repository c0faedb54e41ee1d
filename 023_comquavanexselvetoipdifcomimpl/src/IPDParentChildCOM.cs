/*
 * Wraps a COM IEPParentChild as IPDParentChild: property reads are forwarded, and each PC info
 * object it returns is wrapped in IPDPCInfoCOM with the same client id. An enumeration of PC infos
 * is drained into a Vector before its elements are handed back, with one profiled GetSingleNext
 * call per item.
 */
using System;

namespace com.quavanex.selveto.ipdifcomimpl
{
    using global::com.quavanex.selveto.ipdif;

#region JSharp Imports
using PPRIPDException = com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException;
using WebServiceProfiler = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler;
using com.ms.vjsharp.cor;

#endregion

/// <summary> Implementation of IPDParentChild for COM jobs.
/// </summary>
[JavaFlags(32), JavaInterfaces("1;" +
"com/quavanex/selveto/ipdif/IPDParentChild;")]
public class IPDParentChildCOM:IPDBasicImplCOM, IPDParentChild
{
	private EPCONFIGFACTORYCACHELib.IEPParentChild _pc;
	
	[JavaFlags(0)]
	public IPDParentChildCOM(System.Int32 clientID, EPCONFIGFACTORYCACHELib.IEPParentChild pc):base(clientID)
	{
		_pc = pc;
	}

	#region IPDParentChild Members

	/// <summary>
	/// The key goes to COM unchanged; a COMException is rethrown as PPRIPDException and marks the
	/// measurement failed.
	/// </summary>
	public virtual object getProperty(int at)
	{
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPParentChild.GetProperty");
        bool succeeded = true;
        try
        {
            return _pc.GetProperty(at);
        }
        catch (System.Runtime.InteropServices.COMException e)
        {
            succeeded = false;
            throw new PPRIPDException(e);
        }
        finally
        {
            WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), durationSpan, succeeded);
        }
    }

	public virtual IPDPCInfo getPCInfo(System.String browserId)
	{
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPParentChild.GetPCInfo");
        bool succeeded = true;
        try
        {
            EPCONFIGFACTORYCACHELib.IEPPCInfo pcinfo = _pc.GetPCInfo(browserId);
            // A null result from COM becomes a null return rather than a wrapper around null.
            if (pcinfo != null)
                return new IPDPCInfoCOM(getClientID(), pcinfo);
            return null;
        }
        catch (System.Runtime.InteropServices.COMException e)
        {
            succeeded = false;
            throw new PPRIPDException(e);
        }
        finally
        {
            WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), durationSpan, succeeded);
        }
    }

	public virtual java.util.Enumeration getPCInfoEnum()
	{
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPParentChild.GetPCInfoEnum");
        bool succeeded = true;
        try
        {
            EPCONFIGFACTORYCACHELib.IEPPCInfoEnum pcInfos = _pc.GetPCInfoEnum();
            // The whole list is built before returning, so this measurement spans every nested
            // GetSingleNext measurement. A PPRIPDException from one of those calls is not a
            // COMException, so it leaves this flag true.
            return toVector(pcInfos).elements();
        }
        catch (System.Runtime.InteropServices.COMException e)
        {
            succeeded = false;
            throw new PPRIPDException(e);
        }
        finally
        {
            WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), durationSpan, succeeded);
        }
    }

	/// <summary>
	/// A null enumeration gives an empty Vector; otherwise items are wrapped in order until
	/// GetSingleNext returns null.
	/// </summary>
	private java.util.Vector toVector(EPCONFIGFACTORYCACHELib.IEPPCInfoEnum pcInfos)
	{
		java.util.Vector result = new java.util.Vector();
		if (pcInfos != null)
		{
            for (EPCONFIGFACTORYCACHELib.IEPPCInfo pcinfo = getNextPCInfo(pcInfos); pcinfo != null; pcinfo = getNextPCInfo(pcInfos))
				result.addElement(new IPDPCInfoCOM(getClientID(), pcinfo));
		}
		return result;
	}


	/// <summary>
	/// Each step is measured on its own, so an enumeration of three items records four
	/// measurements, the last being the call that returns null.
	/// </summary>
	private EPCONFIGFACTORYCACHELib.IEPPCInfo getNextPCInfo(EPCONFIGFACTORYCACHELib.IEPPCInfoEnum pcInfos)
	{
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPPCInfo.GetSingleNext");
        bool succeeded = true;
        try
        {
            return pcInfos.GetSingleNext();
        }
        catch (System.Runtime.InteropServices.COMException e)
        {
            succeeded = false;
            throw new PPRIPDException(e);
        }
        finally
        {
            WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), durationSpan, succeeded);
        }
    }

	#endregion
}
}
