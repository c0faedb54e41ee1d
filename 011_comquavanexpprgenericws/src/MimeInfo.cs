/*
 * Carries a MIME type string and a version string, each returned exactly as stored.
 */
using System;
using com.quavanex.pprgenericws;
using com.ms.vjsharp.lang;
namespace com.quavanex.pprgenericws
{
	
	[System.Runtime.InteropServices.Guid("4bdc3d2c-531d-4436-aa35-baa102f6335e")]
	public class MimeInfo
	{
		private string _MimeType;
		private string _Version;
		
		public MimeInfo()
		{
		}
		
		public MimeInfo(string iMimeType)
		{
			_MimeType = iMimeType;
			// Only this constructor fills in a version; an instance from the empty constructor
			// keeps a null version until setVersion is called.
			_Version = "1.0";
		}
		
		public virtual string getMimeType()
		{
			return _MimeType;
		}
		
		public virtual void  setMimeType(string iValue)
		{
			_MimeType = iValue;
		}
		
		public virtual string getVersion()
		{
			return _Version;
		}
		
		public virtual void  setVersion(string iValue)
		{
			_Version = iValue;
		}
	}
}
