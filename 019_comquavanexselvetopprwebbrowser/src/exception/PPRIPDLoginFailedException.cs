/*
 * Login failure exception with code 1308 and either a default or a given message. The COM form
 * keeps the COM error's code and message instead.
 */
using System;
namespace com.quavanex.selveto.pprwebbrowser.exception
{
	
	public class PPRIPDLoginFailedException : PPRIPDException
	{
		public PPRIPDLoginFailedException():base(1308, "PPRIPDLoginFailedException")
		{
		}
		public PPRIPDLoginFailedException(System.String message):base(1308, message)
		{
		}
		
		public PPRIPDLoginFailedException(System.Runtime.InteropServices.COMException coe):base(coe)
		{
		}
	} //end of class
} //end of namespace
