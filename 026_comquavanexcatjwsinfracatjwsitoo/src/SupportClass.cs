/// <summary>
/// Java string operations on System.String and the wrapping of .NET exceptions as Java
/// throwables, used by the Java source parser (ParserModel, ParserResult, JavaTokenMgrError).
/// </summary>
internal class SupportClass
{
	internal class StringSupport
	{
		public static int Length(string s) => s.Length;
		public static char CharAt(string s, int index) => s[index];
		public static int IndexOf(string s, char c) => s.IndexOf(c);
		public static int IndexOf(string s, string sub) => s.IndexOf(sub, System.StringComparison.Ordinal);
		public static int LastIndexOf(string s, string sub) => s.LastIndexOf(sub, System.StringComparison.Ordinal);
		public static string Substring(string s, int begin) => s.Substring(begin);
		public static string Substring(string s, int begin, int end) => s.Substring(begin, end - begin);
		public static string Replace(string s, char oldChar, char newChar) => s.Replace(oldChar, newChar);
		public static string ValueOf(char c) => c.ToString();
	}

	internal class ThrowableWrapper
	{
		public static global::java.lang.Throwable wrapThrowable(System.Exception e) => com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e);
	}
}
