using System;

namespace com.quavanex.catjwsinfra.uddi
{
	/// <summary>
	/// The message could not be handled properly by the UDDI registry during the publication process.
	/// This exception has to be caught by the client application.
	/// </summary>
	/// <param name="message">the detailed message</param>
	public sealed class UDDIPublishException : java.lang.Exception
	{
    #region Constructor
		/// <summary>
		/// Also used to wrap failures while computing URLs, not only save and delete errors.
		/// </summary>
		public UDDIPublishException(string message) : base (message)
		{
		}
    #endregion
	}
}
