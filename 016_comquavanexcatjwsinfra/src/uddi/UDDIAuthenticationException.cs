using System;

namespace com.quavanex.catjwsinfra.uddi
{
	/// <summary>
	/// Something doesn't work with the authentication. This exception has to be caught
	/// by the client application.
	/// </summary>
	/// <param name="message">the detailed message</param>
	public class UDDIAuthenticationException : java.lang.Exception
	{
    #region Constructor
		/// <summary>
		/// Derives from java.lang.Exception, so it is a checked J# exception and not a
		/// System.Exception subtype.
		/// </summary>
		public UDDIAuthenticationException(string message) : base (message)
		{
		}
    #endregion
	}
}
