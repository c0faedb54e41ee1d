using System;
using com.quavanex.catjsystem.catjsylm;

namespace com.quavanex.catjsystem.catjsylm
{
	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	public class CATLMException : System.Exception
	{		
		/// <summary>
		/// Base Exception.Message is not set by any constructor; the text is only available through
		/// ToString.
		/// </summary>
		private string errMessage;

		// ......................................

		/// <summary> 
		/// creates a new exception as the conversion of the given exception.
		/// </summary>
		public CATLMException(System.Exception e)
		{
			
			// convert a exception in a catlm error
			errMessage = e.ToString();
		}

		// ......................................

		/// <summary> 
		/// creates a new exception due to a lm error described by the errorCode.
		/// </summary>
		public CATLMException(int errorCode)
		{
			
			// convert a code error in a catlm error
			errMessage = "Error " + errorCode;
		}

		// ......................................

		/// <summary> 
		/// creates a new exception with the given error message.
		/// </summary>
		public CATLMException(string errorMessage)
		{
			
			// create catlm error 
			errMessage = errorMessage;
		}


		/// <summary> 
		/// returns a string representation of this exception.
		/// </summary>
		public override string ToString()
		{
			// Returns only the message, so Exception's usual stack trace text is not included.
			return (errMessage);
		}
	}
}
