/*
 * Static helpers that pass URL encoding and decoding to System.Web.HttpUtility and return a fixed
 * encoding name.
 */
using System;
using java.io;

namespace com.quavanex.v5jsystem.web
{
	
	public class HttpUtility
	{
		/// <summary> used to encode a string
		/// 
		/// </summary>
		public static System.String URLencode(System.String iInput)
		{
			// The single-argument UrlEncode encodes as UTF-8.
			return System.Web.HttpUtility.UrlEncode(iInput);
		}
		
		public static System.String URLdecode(System.String iInput)
		{
			return System.Web.HttpUtility.UrlDecode(iInput);
		}
		
		public static System.String getUTF8Alias()
		{
			return "UTF8";
		}
		public override System.String ToString()
		{
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
	}
}
