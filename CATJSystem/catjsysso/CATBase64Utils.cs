// Part of the maker's framework, used by 016.
namespace com.quavanex.catjsystem.catjsysso
{
	/// <summary>Base64 text of bytes and back (credentials are kept base64-encoded in settings).</summary>
	public class CATBase64Utils
	{
		public static string encode(sbyte[] data) => System.Convert.ToBase64String((byte[])(System.Array)data);
		public static sbyte[] decode(string text) => (sbyte[])(System.Array)System.Convert.FromBase64String(text);
	}
}
