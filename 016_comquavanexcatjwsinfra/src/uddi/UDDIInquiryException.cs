using System;

namespace com.quavanex.catjwsinfra.uddi
{
	/// <summary>
	/// The message could not be handled properly by the UDDI registry during the request process.
	/// This exception has to be caught by the client application.
	/// </summary>
	/// <param name="message">the detailed message</param>
	public sealed class UDDIInquiryException : java.lang.Exception
	{
    #region Constructor
		/// <summary>
		/// Thrown both for failed inquiries and for missing or duplicate registry entries.
		/// </summary>
		public UDDIInquiryException(string message) : base (message)
		{
		}
    #endregion
	}
}
