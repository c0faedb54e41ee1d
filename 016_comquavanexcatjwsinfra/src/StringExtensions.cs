namespace com.quavanex.catjwsinfra
{
	/// <summary>
	/// The Java String.getBytes() the servlets call on string literals: the bytes of the string in
	/// the platform's default encoding.
	/// </summary>
	internal static class StringExtensions
	{
		public static sbyte[] GetBytes(this string s)
		{
			return com.ms.vjsharp.lang.StringImpl.getBytes(s);
		}
	}
}
