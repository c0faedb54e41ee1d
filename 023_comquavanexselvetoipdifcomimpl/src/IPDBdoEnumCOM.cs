/*
 * Turns a COM enumeration of base data objects into a java.util.Vector of IPDBaseDataObjectCOM
 * wrappers that carry this object's client ID. toVector calls getNextBdo repeatedly. Each call is
 * a separate profiler measurement, and COM failures are rethrown as PPRIPDException.
 */
using System;
using IEnumBaseDataObject = EPCONFIGFACTORYCACHELib.IEnumBaseDataObject;
using IEP_BaseDataObject = EPCONFIGFACTORYCACHELib.IEP_BaseDataObject;
using COMException = System.Runtime.InteropServices.COMException;
using PPRIPDException = com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException;
using java.util;
using Vector = java.util.Vector;
namespace com.quavanex.selveto.ipdifcomimpl {
	
	
	public class IPDBdoEnumCOM:IPDBasicImplCOM {
		public  IPDBdoEnumCOM(System.Int32 clientID):base(clientID) 
		{
		}
		
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual Vector toVector(IEnumBaseDataObject bdos)
		{
			Vector v = new Vector();
			// A null enumeration yields an empty Vector rather than an error.
			if (bdos != null) {
				// Reading starts from the enumeration's current position and stops at the first
				// null from GetSingleNext. A PPRIPDException mid-loop discards the elements
				// gathered so far.
				for (IEP_BaseDataObject bdo = getNextBdo(bdos); bdo != null; bdo = getNextBdo(bdos))
					v.addElement(new IPDBaseDataObjectCOM(getClientID(), bdo));
			}
			return v;
		}
		/// <exception cref="com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException">such</exception>
		public virtual IEP_BaseDataObject getNextBdo(IEnumBaseDataObject bdos)
		{
			System.Int64 handle = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEnumBaseDataObject.GetSingleNext");
			bool ok = true;
			try {
				return bdos.GetSingleNext();
			}
			catch (System.Runtime.InteropServices.COMException exp) {
				ok = false;
				throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException(exp);
			}
			finally {
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), handle, ok);
			}
		}
	}
}
