// Part of the maker's framework (com.quavanex.catjsystem.catjsypersistency.jdbc), used by 039.
namespace com.quavanex.catjsystem.catjsypersistency.jdbc
{
	/// <summary>
	/// How a database outside this process is reached: through the application server's data
	/// source (_useDataSource), or directly at the host and port of its JDBC URL
	/// ("jdbc:sub://host:port/db" or "jdbc:sub:thin:@host:port:sid").
	/// </summary>
	public class CATJDBCConnection
	{
		public static bool _useDataSource = true;
		private readonly string _url;
		private readonly string _user;

		public CATJDBCConnection(string[] args)
		{
			_url = args.Length > 0 ? args[0] : null;
			_user = args.Length > 1 ? args[1] : null;
		}

		public virtual string getURL() { return _url; }
		public virtual string getUser() { return _user; }

		/// <summary>Opens and closes a connection to the database listener; throws when there is none.</summary>
		public virtual void check()
		{
			if (_useDataSource) throw new java.lang.Exception("no application server data source in this process");
			System.Text.RegularExpressions.Match m = System.Text.RegularExpressions.Regex.Match(_url ?? "", @"(?://|@)([^:/;@]+):(\d+)");
			if (!m.Success) throw new java.lang.Exception("no host and port in database URL " + _url);
			using (System.Net.Sockets.TcpClient client = new System.Net.Sockets.TcpClient())
				client.Connect(m.Groups[1].Value, int.Parse(m.Groups[2].Value));
		}
	}
}
