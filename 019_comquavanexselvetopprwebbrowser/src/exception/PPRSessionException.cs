using System;

namespace com.quavanex.selveto.pprwebbrowser.exception
{
	/// <summary>
	/// This exception must be thrown when a client tries to use an expired
	/// or an invalid session.
	///
	/// Stops branching to a login web-page in AccessManager.asp
	/// </summary>
	public class PPRSessionException : PPRException
	{
		
		private const long serialVersionUID = 3257002155280971064L;
		
		public const System.String MSG_DEFAULT = "PPRSessionException";
		public const System.String MSG_EXPIRED = "Invalid session token or session expired";
		
		/// <summary>
		/// This constructor leaves the code at 0, while the message-only constructor sets 1326.
		/// Callers relying on 1326 must pass a message, for example MSG_EXPIRED.
		/// </summary>
		public PPRSessionException() : base("PPRSessionException")
		{
		}
		public PPRSessionException(System.String message) : base(1326, message)
		{
		}
		public PPRSessionException(int code, System.String message) : base(code, message)
		{
		}
	}
}
