using System;
using com.quavanex.catjsystem.catjsylm;

namespace com.quavanex.catjsystem.catjsylm
{
	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	public interface LicenseManager
	{
		
		/// <summary> 
		/// Returns an array of CATLMProduct objects known by the component database
		/// </summary>
		CATLMProduct[] getProductArray();

		/// <summary>
		/// Must be called before products are queried, because the component database is filled
		/// from the low level license array here.
		/// </summary>
		void initialize();

		CATLMContext openContext();

		/// <summary>
		/// Releases every transaction still in the context; the context can then be reused but
		/// holds nothing.
		/// </summary>
		void closeContext(CATLMContext context);

		/// <summary> 
		/// Requests the license for the given product.
		/// if the given manual check flag is true, then the license
		/// will have to be checked by the CATLM.check or CATLM.check(context)
		/// methods otherwise it will be checked periodically
		/// by the license manager.
		/// You can give a listener that is to be notified when
		/// the license manager detects a check failure.
		/// or you can use null as the listener argument
		/// </summary>
		CATLMTransaction request(CATLMContext context, String product, bool manualCheckFlag, CATLMLicenseListener listener);
		
		/// <summary>
		/// Refreshes timestamps of all transactions in the context.
		/// </summary>
		void check(CATLMContext context);

		/// <summary>
		/// Throws CATLMException if the transaction is unknown to the manager or not in the given
		/// context.
		/// </summary>
		void release(CATLMContext context, CATLMTransaction transaction);

		/// <summary> 
		/// Adds the given listener to the license manager's list
		/// of license checking listeners.
		/// </summary>
		void addLicenseListener(CATLMLicenseListener listener);
		
		
		/// <summary> 
		/// Removes the given listener from the license manager's list
		/// of license checking listeners.
		/// </summary>
		void removeLicenseListener(CATLMLicenseListener listener);

		};
}
