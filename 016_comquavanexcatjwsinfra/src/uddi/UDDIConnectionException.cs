using System;

namespace com.quavanex.catjwsinfra.uddi
{
	/// <summary>
	/// Something doesn't work with the UDDI connection. This exception has to be caught 
	/// by the client application.
	/// </summary>
	/// <param name="message">the detailed message</param>
	public sealed class UDDIConnectionException : java.lang.Exception
	{
		/// <summary>
		/// Derives from java.lang.Exception, like the other UDDI exceptions in this package.
		/// </summary>
		public UDDIConnectionException(string message) : base (message)
		{
		}
	}
}
