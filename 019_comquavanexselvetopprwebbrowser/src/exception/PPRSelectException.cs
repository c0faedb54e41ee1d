/*
 * Selection failure; the no-argument and message constructors set code 1130, while the
 * two-argument form lets the caller pick any code.
 */
using System;

namespace com.quavanex.selveto.pprwebbrowser.exception
{
	public class PPRSelectException : PPRException
	{
		
		
		private const long serialVersionUID = 3257002155280971064L;
		
		public PPRSelectException() : base(1130, "PPRSelectException")
		{
		}
		public PPRSelectException(System.String message) : base(1130, message)
		{
		}
		public PPRSelectException(int code, System.String message) : base(code, message)
		{
		}
	}
}
