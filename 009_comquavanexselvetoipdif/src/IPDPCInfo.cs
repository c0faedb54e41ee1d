using System;
namespace com.quavanex.selveto.ipdif
{
	/// <summary>
	/// IPDPCInfo holds one entry of a parent/child relation. IPDPC_QUANTITY returns a Long, so
	/// callers must unbox it rather than cast it to int.
	/// </summary>
	public interface IPDPCInfo
	{
		//
		// Get property (Read Only)
		//
		/// 
		/// <summary>When key = IPDPC_OBJECTID,     a String is returned 
		/// When key = IPDPC_QUANTITY ,     a Long is returned
		/// When key = IPDPC_BROWSERID,     a String is returned</summary>
		Object getProperty(int key);// throws PPRIPDException;
	}
}
