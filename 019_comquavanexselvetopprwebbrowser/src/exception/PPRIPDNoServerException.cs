/*
 * No-server exception with code 1311 and either a default or a given message. The COM form keeps
 * the COM error's code and message instead.
 */
using System;
namespace com.quavanex.selveto.pprwebbrowser.exception
{
	
	public class PPRIPDNoServerException : PPRIPDException
	{
		public PPRIPDNoServerException():base(1311, "PPRIPDNoServerException")
		{
		}
		public PPRIPDNoServerException(System.String message):base(1311, message)
		{
		}
		
		public PPRIPDNoServerException(System.Runtime.InteropServices.COMException coe):base(coe)
		{
		}
	} //end of class
} //end of namespace
