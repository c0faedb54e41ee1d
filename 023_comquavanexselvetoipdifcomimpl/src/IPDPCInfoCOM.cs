/*
 * Wraps a COM IEPPCInfo object as IPDPCInfo for one client id and forwards property reads to it.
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

/// <summary> Implementation of IPDPCInfo for COM jobs.
/// </summary>
[JavaFlags(32), JavaInterfaces("1;" +
"com/quavanex/selveto/ipdif/IPDPCInfo;")]
public class IPDPCInfoCOM:IPDBasicImplCOM, IPDPCInfo
{
	private EPCONFIGFACTORYCACHELib.IEPPCInfo _pcinfo;
	
	[JavaFlags(0)]
	public IPDPCInfoCOM(System.Int32 clientID, EPCONFIGFACTORYCACHELib.IEPPCInfo pcinfo):base(clientID)
	{
		_pcinfo = pcinfo;
	}
	#region IPDPCInfo Members

	/// <summary>
	/// Opens a profiler measurement, forwards the key and closes the measurement in finally.
	/// succeeded is false only when a COMException was caught and rethrown as PPRIPDException;
	/// other exceptions pass through, and the measurement is still closed as succeeded.
	/// </summary>
	public virtual object getProperty(int key)
	{
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPPCInfo.Get");
        bool succeeded = true;
        try
        {
            return _pcinfo.GetProperty(key);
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
