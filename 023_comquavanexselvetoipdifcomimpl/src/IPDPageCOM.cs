/*
 * Adapts a COM IEPPage so that callers reach its properties through the IPDPage interface, tagged
 * with the client id it was built for.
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

/// <summary>
/// Implementation of IPDPage for COM jobs.
/// </summary>

[JavaFlags(32), JavaInterfaces("1;" +
"com/quavanex/selveto/ipdif/IPDPage;")]
public class IPDPageCOM:IPDBasicImplCOM, IPDPage
{
	private EPCONFIGFACTORYCACHELib.IEPPage _page;
	
	[JavaFlags(0)]
	public IPDPageCOM(System.Int32 clientID, EPCONFIGFACTORYCACHELib.IEPPage page):base(clientID)
	{
		_page = page;
	}
	#region IPDPage Members

	/// <summary>
	/// The measurement is ended in finally on every exit. The flag is cleared only when a
	/// COMException is caught, and that exception is rethrown wrapped in PPRIPDException, so
	/// callers see COM failures from this call as PPRIPDException.
	/// </summary>
	public virtual object getProperty(int key)
	{
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPPage.Get");
        bool succeeded = true;
        try
        {
            return _page.GetProperty(key);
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
