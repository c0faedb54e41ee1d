// Part of the maker's framework (com.quavanex.catjsystem), used by 022.
namespace com.quavanex.catjsystem
{
	/// <summary>Where the running system lives on this operating system.</summary>
	public class BindingsOS
	{
		/// <summary>The directory of the running program's binaries.</summary>
		public static string getSystemDir()
		{
			return System.AppDomain.CurrentDomain.BaseDirectory;
		}

		public static string getSystemFileSeparator()
		{
			return java.io.File.separator;
		}
	}
}
