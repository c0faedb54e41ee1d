/*
 * Wraps a COM exception as an IPD exception that carries the COM error code and message.
 */
using System;
namespace com.quavanex.selveto.pprwebbrowser.exception
{
	
	public class PPRIPDCOMException : PPRIPDException
	{
		private System.String _comexception;
		public PPRIPDCOMException(System.Runtime.InteropServices.COMException ce):base(ce)
		{
			_comexception = null;
			base.setCode(ce.ErrorCode);
		}
	} //end of class
} //end of namespace
