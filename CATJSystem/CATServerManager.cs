// Part of the maker's framework, used by 016 (CATServiceSessionTable).
namespace com.quavanex.catjsystem
{
	/// <summary>
	/// Gives the server plugin of a name for an environment, creating and initialising it (init(env))
	/// on first request. Names are framework server names ("CATJsyPO") or full class names.
	/// </summary>
	public class CATServerManager
	{
		private static readonly java.util.Hashtable _servers = new java.util.Hashtable();
		private static readonly java.util.Hashtable _classes = new java.util.Hashtable();

		static CATServerManager()
		{
			_classes.put("CATJsyPO", typeof(catjsypo.CATPO));
		}

		public static CATServer getServer(catjsyenv.CATEnvironment env, string name)
		{
			string key = (env == null ? "" : env.getName()) + "|" + name;
			lock (_servers)
			{
				CATServer server = (CATServer)_servers.get(key);
				if (server == null)
				{
					System.Type type = (System.Type)_classes.get(name) ?? java.lang.Class.forName(name).ToType();
					server = (CATServer)System.Activator.CreateInstance(type);
					server.init(env);
					_servers.put(key, server);
				}
				return server;
			}
		}
	}
}
