// Part of the maker's framework (com.quavanex.catjsystem), used by 016/021/024.
namespace com.quavanex.catjsystem
{
	/// <summary>Knows the names under which this server can be reached.</summary>
	public class CATServletManager
	{
		/// <summary>
		/// True when the URL root (e.g. "http://host:8080") names this machine: its host is
		/// localhost, a loopback address, this machine's name or one of its addresses.
		/// </summary>
		public static bool isHostAlias(string urlRoot)
		{
			try
			{
				string host = new System.Uri(urlRoot).Host;
				if (string.Equals(host, "localhost", System.StringComparison.OrdinalIgnoreCase)) return true;
				string self = System.Net.Dns.GetHostName();
				if (string.Equals(host, self, System.StringComparison.OrdinalIgnoreCase)) return true;
				System.Net.IPAddress[] mine = System.Net.Dns.GetHostAddresses(self);
				foreach (System.Net.IPAddress a in System.Net.Dns.GetHostAddresses(host))
				{
					if (System.Net.IPAddress.IsLoopback(a)) return true;
					foreach (System.Net.IPAddress m in mine) if (a.Equals(m)) return true;
				}
			}
			catch (System.Exception)
			{
			}
			return false;
		}
	}
}
