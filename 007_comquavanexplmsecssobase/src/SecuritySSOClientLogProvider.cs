/*
 * Builds plain-text log entries for SSO authentication outcomes as the ISSOLogContentProvider
 * implementation. Both callbacks use the same layout: a timestamp block from getTime, a status
 * line, a row of asterisks, a line with the user, and then the text from getHostInformation.
 */
using System;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;

namespace com.quavanex.plmsecssobase
{
	[com.ms.vjsharp.cor.JavaInterfaces("1;com/quavanex/plmsecssobase/ISSOLogContentProvider;")]
	public partial class SecuritySSOClientLogProvider:ISSOLogContentProvider
	{
		
		public virtual System.String onAuthenticationFailure(System.String iSSOUser)
		{
			java.lang.StringBuffer sb = new java.lang.StringBuffer();
			
			sb.append(getTime());
			sb.append("Authentication FAILED\n");
			sb.append("**********************\n");
			// A null iSSOUser is concatenated as an empty string, so the line still appears.
			sb.append("Authenticated SSO User: " + iSSOUser + "\n");
			sb.append(getHostInformation());
			
			return sb.ToString();
		}
		
		public virtual System.String onAuthenticationSuccess(System.String iSSOUser)
		{
			java.lang.StringBuffer sb = new java.lang.StringBuffer();
			
			sb.append(getTime());
			sb.append("Authentication SUCCESS\n");
			sb.append("*********************\n");
			sb.append("SSO User trying to authenticate: " + iSSOUser + "\n");
			sb.append(getHostInformation());
			
			return sb.ToString();
		}
		
		private System.String getTime()
		{
			java.lang.StringBuffer time = new java.lang.StringBuffer();
			
			// Takes the current system time at the moment the entry is built. The surrounding
			// newlines put the date on its own line.
			java.util.Date t = new java.util.Date(java.lang.System.currentTimeMillis());
			time.append("\n" + t.ToString() + "\n");
			
			return time.ToString();
		}
		
		public SecuritySSOClientLogProvider()
		{
		}
		
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[com.ms.vjsharp.cor.JavaFlags(0x408005)]
		public virtual System.Object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
		
		[com.ms.vjsharp.cor.JavaFlags(0x408001)]
		public override System.String ToString()
		{
			// Returns the J# runtime's default object text, not a log entry.
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
	}
}
