// Part of the maker's framework (com.quavanex.catjsystem.catjsyxmlparser), used by 014 ClassDef, AttributeDef.
namespace com.quavanex.catjsystem.catjsyxmlparser
{
	/// <summary>Pool of shared strings: equal strings come back as one object (so they compare by reference).</summary>
	public class StringPool
	{
		public static string addString(string iString)
		{
			return iString == null ? null : string.Intern(iString);
		}
	}
}
