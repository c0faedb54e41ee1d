/*
 * Common base for the IPD exceptions, passing a code and message up to PPRException. The COM form
 * copies the COM error code and message, and the copy form takes both from another IPD exception.
 */
using System;
namespace com.quavanex.selveto.pprwebbrowser.exception
{
	
	public class PPRIPDException : PPRException
	{
		public PPRIPDException():base("PPRIPDException")
		{
		}
		public PPRIPDException(System.String message):base(message)
		{
		}
		public PPRIPDException(int code, System.String message):base(code, message)
		{
		}
		
		public PPRIPDException(System.Runtime.InteropServices.COMException coe):base(coe.ErrorCode, coe.Message)
		{
		}
		public PPRIPDException(PPRIPDException ipdex):base(ipdex.getCode(), ipdex.getMessage())
		{
		}
	} //end of class
} //end of namespace
