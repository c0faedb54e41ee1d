// Part of the maker's framework, used by 016.
namespace com.quavanex.catjsystem.catjsypersistency
{
	/// <summary>
	/// Gives connections to named databases ("JSystem"). Each database lives in this process for
	/// as long as it runs; every connection to a name sees the same tables.
	/// </summary>
	public class CATPersistencyManager
	{
		private static readonly java.util.HashMap _databases = new java.util.HashMap();

		// Connection definitions for databases outside this process (039 CATCheckRuntime)
		private static readonly java.util.HashMap _instances = new java.util.HashMap();

		/// <summary>Defines how the named database is reached: args = JDBC URL, user, password (further ones unused).</summary>
		public static void createInstance(string name, string[] args)
		{
			lock (_instances) _instances.put(name, new jdbc.CATJDBCConnection(args));
		}

		/// <summary>Throws unless the database defined under the name answers.</summary>
		public static void checkConnection(string name)
		{
			jdbc.CATJDBCConnection definition;
			lock (_instances) definition = (jdbc.CATJDBCConnection)_instances.get(name);
			if (definition == null) throw new java.lang.Exception("no database defined as " + name);
			definition.check();
		}

		public static CATConnection getConnection(string name)
		{
			lock (_databases)
			{
				java.util.HashMap tables = (java.util.HashMap)_databases.get(name);
				if (tables == null) _databases.put(name, tables = new java.util.HashMap());
				return new CATConnection(name, tables);
			}
		}
	}
}
