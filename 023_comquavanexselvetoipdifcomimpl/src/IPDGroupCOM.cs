namespace com.quavanex.selveto.ipdifcomimpl
{
	using System;

	using EPCONFIGFACTORYCACHELib;
	using EPPOOLINGSERVERLib;
	using ERGOPLANDOIMPLLib;

	using IPDSERVERLib;

	using com.quavanex.pprgenericws;


	using com.quavanex.selveto.pprwebbrowser.exception;
	using System.Runtime.InteropServices;
	using com.quavanex.selveto.pprwebbrowser.util;


    /// <summary> * Wrapper for com.quavanex.selveto.ipdif.IPDGroup delegates to Group.
    /// 	  * 
    /// 	  * @version 1.0
    /// 	  * @see com.quavanex.selveto.ipdif.IPDGroup
    /// 	  *  </summary>
    /// 	<remarks>
    /// 	Created 01.02.02  </remarks>
	public class IPDGroupCOM : IPDBasicImplCOM, com.quavanex.selveto.ipdif.IPDGroup
	{
		/// <summary>
		/// The wrapped server group; each getProperty call goes to it directly.
		/// </summary>
		private IEPGroup _group;

        /// <summary>
        /// Wraps a Group object.
        /// </summary>
        /// <param name="clientID"></param>
        /// <param name="group"></param>
		public IPDGroupCOM(int clientID, IEPGroup group) : base(clientID)
		{
			_group = group;
		}

		/// <summary> * Forward call to the wrapped object.
		/// 	  * 
		/// 	  * @param key indentifies the property defined by this group.
		/// 	  * @return a Integer ..
		/// 	  * @exception PPRIPDException
		/// 	  *  </summary>
		/// 	<seealso cref="com.quavanex.selveto.ipdif.IPDGroup">
		/// 	</seealso>
		/// 	<remarks>
		/// 	Created 01.02.02  </remarks>
		public virtual Object getProperty(int key)
		{
			long queryStartTime = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPGroup.Get");
			bool queryExecutionSuccessful = true;
			try
			{
				// The key is passed to the server unchanged, and the value comes back without any
				// conversion.
				return _group.GetProperty(key);
			}
			catch (System.Runtime.InteropServices.COMException ex)
			{
				queryExecutionSuccessful = false;
				// COM errors are wrapped in PPRIPDException, so callers handle only that exception
				// type.
				throw new PPRIPDException(ex);
			}
			finally
			{
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(),queryStartTime,queryExecutionSuccessful);
			}
		} //getProperty
	}
}
