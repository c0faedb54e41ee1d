/*
 * Wraps a COM attribute object behind the IPD attribute interface, timing each property lookup
 * with the web service profiler under the wrapper's client ID and rethrowing COM failures as
 * PPRIPDException.
 */
using System;
using IPDAttribute = com.quavanex.selveto.ipdif.IPDAttribute;
using COMException = System.Runtime.InteropServices.COMException;
using IEPAttribute = EPCONFIGFACTORYCACHELib.IEPAttribute;
using IAttributeDictionary = EPCONFIGFACTORYCACHELib.IAttributeDictionary;
using PPRIPDException = com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException;
namespace com.quavanex.selveto.ipdifcomimpl {
	
	public class IPDAttributeCOM:IPDBasicImplCOM, IPDAttribute {
		
		private IEPAttribute _attribute;
		public  IPDAttributeCOM(System.Int32 clientID, IEPAttribute attribute):base(clientID) 
		{
			_attribute = attribute;
		}
		
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual System.Object getProperty(System.Int32 key)
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPAttribute.GetProperty");
			bool ok = true;
			try {
				return _attribute.GetProperty(key);
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				// The measurement opened before the try is closed here whatever happens. ok
				// becomes false only on a COMException, so any other exception is still recorded
				// as a success.
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
	}
}
