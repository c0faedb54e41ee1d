using System;
using com.ms.vjsharp.cor;

namespace com.quavanex.selveto.pprwebbrowser.exception
{
	/// <summary>
	/// Creates a PPRException for the web service as base class.
	/// </summary>
	public class PPRException : java.lang.Exception
	{
		
		/// <summary>
		/// Every exception class in this family declares this same value.
		/// </summary>
		private const long serialVersionUID = 3257002155280971064L;
		
		
		/// <summary>
		/// Stays 0 unless a code is passed to a constructor or setCode is called.
		/// </summary>
		private int _code;
		
		/// <summary>
		/// Creates an instance of this exception.
		/// </summary>
		public PPRException() : base("PPR Exception")
		{
			_code = 0;
		}
		/// <summary>
		/// Creates an instance of this exception.
		/// </summary>
		public PPRException(System.String message) : base(message)
		{
			_code = 0;
		}
		/// <summary>
		/// Creates an instance of this exception.
		/// </summary>
		public PPRException(int code, System.String message) : base(message)
		{
			// setCode is virtual, so a subclass override runs here, before the subclass
			// constructor body.
			_code = 0;
			setCode(code);
		}
		/// <summary>
		/// Get a message code host understand.
		/// </summary>
		/// <returns>The code of this exception</returns>
		public virtual int getCode()
		{
			return _code;
		}
		/// <summary>
		/// Used internally to convert this exception to CATServiceException.
		/// </summary>
		public virtual com.quavanex.catjwsinfra.CATServiceException toCSE()
		{
			// Only the code and message are passed on. The cause and stack trace are not carried
			// into the new exception.
			int code = getCode();
			System.String message = getMessage();
			return new com.quavanex.catjwsinfra.CATServiceException(code, message, new System.String[0]);
		}
		/// <summary>
		/// Set the code to operate with client.
		/// </summary>
		/// <param name="code">Integer</param>
		[JavaFlags(4)]
		public virtual void  setCode(int code)
		{
			_code = code;
		}
	}
}
