// helper-issue12: part of the maker's framework (com.quavanex.catjsystem.catjsyxmlparser), written from its callers.
namespace com.quavanex.catjsystem.catjsyxmlparser
{
	/// <summary>XML text escaping and base64 helpers.</summary>
	public class Util
	{
		/// <summary>Escapes a text value for element content; null gives null.</summary>
		public static string encodeValue(string value)
		{
			if (value == null) return null;
			return value.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;");
		}

		/// <summary>Escapes a value for an attribute between double quotes; null gives null.</summary>
		public static string encodeAttributeValue(string value)
		{
			if (value == null) return null;
			return encodeValue(value).Replace("\"", "&quot;").Replace("'", "&apos;");
		}

		/// <summary>Turns the predefined and numeric character references back into characters.</summary>
		public static string decodeValue(string value)
		{
			if (value == null || value.IndexOf('&') < 0) return value;
			return System.Net.WebUtility.HtmlDecode(value);
		}

		/// <summary>Base64 text of the bytes.</summary>
		public static string base64(sbyte[] data)
		{
			return System.Convert.ToBase64String((byte[])(System.Array)data);
		}

		/// <summary>Bytes of base64 text.</summary>
		public static sbyte[] base64(string data)
		{
			return (sbyte[])(System.Array)System.Convert.FromBase64String(data);
		}
	}
}
