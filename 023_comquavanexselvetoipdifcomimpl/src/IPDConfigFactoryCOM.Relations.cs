// The two helpers of IPDConfigFactoryCOM that getPCEnum2 and getPPRRelationsEnum(string, string) call, beside
// their siblings getPCEnumInternal and getPPRRelationsEnumInternal(IPDBaseDataObject, string).
namespace com.quavanex.selveto.ipdifcomimpl
{
	using EPCONFIGFACTORYCACHELib;
	using com.quavanex.selveto.ipdif;
	using com.quavanex.selveto.pprwebbrowser.exception;
	using WebServiceProfiler = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler;

	public partial class IPDConfigFactoryCOM
	{
		/// <summary>As getPCEnumInternal, but the caller's filter is passed on; a null object asks by type name alone.</summary>
		private IEPParentChildEnum getPCEnum2Internal(IPDBaseDataObject bdo, string typeName, string browserId, int filter)
		{
			// The profiler measurement opens before the COM call and is closed in the finally
			// block, so the call is timed whether it returns or throws; the flag passed at the end
			// records which of the two happened.
			long queryStartTime = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPConfigFactoryCache.GetPCEnum");
			bool queryExecutionSuccessful = true;
			try
			{
				// A null bdo stays null after the cast and is passed on as a null object, so the
				// cache answers by typeName alone.
				IPDBaseDataObjectCOM theBdo = (IPDBaseDataObjectCOM)bdo;
				return _factory.GetPCEnum(theBdo == null ? null : theBdo.getBdo(), typeName, null, browserId, filter);
			}
			catch (System.Runtime.InteropServices.COMException ex)
			{
				// The flag is cleared before the COMException is wrapped, so the measurement is
				// logged as failed and the caller sees a PPRIPDException instead of the COM error.
				queryExecutionSuccessful = false;
				throw new PPRIPDException(ex);
			}
			finally
			{
				WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), queryStartTime, queryExecutionSuccessful);
			}
		}

		private IEPParentChildEnum getPPRRelationsEnumInternal(string typeName, string configuration)
		{
			// This follows the same timing and wrapping pattern as getPCEnum2Internal, recorded
			// under the GetPPRRelationsEnum label.
			long queryStartTime = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPConfigFactoryCache.GetPPRRelationsEnum");
			bool queryExecutionSuccessful = true;
			try
			{
				return _factory.GetPPRRelationsEnum(typeName, configuration);
			}
			catch (System.Runtime.InteropServices.COMException ex)
			{
				queryExecutionSuccessful = false;
				throw new PPRIPDException(ex);
			}
			finally
			{
				WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), queryStartTime, queryExecutionSuccessful);
			}
		}
	}
}
