// Part of the maker's framework (com.quavanex.catjsystem), used by 016/021/024.
namespace com.quavanex.catjsystem
{
	/// <summary>Registry of login exits consulted by the HTTP client when a server asks for credentials.</summary>
	public class CATLogin
	{
		private static readonly java.util.Vector _exits = new java.util.Vector();

		public static void register(CATILogin exit)
		{
			lock (_exits) if (!_exits.contains(exit)) _exits.addElement(exit);
		}

		public static void unregister(CATILogin exit)
		{
			lock (_exits) _exits.removeElement(exit);
		}

		/// <summary>Header lines of the first exit that answers the challenge, or null.</summary>
		public static string[] login(string header, bool proxy)
		{
			object[] exits;
			lock (_exits) { exits = new object[_exits.size()]; _exits.copyInto(exits); }
			foreach (CATILogin exit in exits)
			{
				string[] lines = proxy ? exit.proxyLogin(header) : exit.login(header);
				if (lines != null) return lines;
			}
			return null;
		}
	}
}
