// Part of the maker's framework (com.quavanex.catjsystem.catjsyxmlparser).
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

		/// <summary>A name made fit for an XML element or attribute name (a space gives "_x0020_"); null gives null.</summary>
		public static string encodeName(string name)
		{
			return name == null ? null : System.Xml.XmlConvert.EncodeLocalName(name);
		}

		/// <summary>The name encodeName was given.</summary>
		public static string decodeName(string name)
		{
			return name == null ? null : System.Xml.XmlConvert.DecodeName(name);
		}

		/// <summary>Hexadecimal text of the bytes (xs:hexBinary).</summary>
		public static string hexa(sbyte[] data)
		{
			return System.BitConverter.ToString((byte[])(System.Array)data).Replace("-", "");
		}

		/// <summary>Bytes of hexadecimal text.</summary>
		public static sbyte[] hexa(string data)
		{
			byte[] bytes = new byte[data.Length / 2];
			for (int i = 0; i < bytes.Length; i++)
				bytes[i] = System.Convert.ToByte(data.Substring(2 * i, 2), 16);
			return (sbyte[])(System.Array)bytes;
		}
	}
}
