// helper-issue12: part of the maker's framework, written from its callers in 016.
namespace com.quavanex.catjsystem.catjsypersistency
{
	/// <summary>
	/// Gives connections to named databases ("JSystem"). Each database lives in this process for
	/// as long as it runs; every connection to a name sees the same tables.
	/// </summary>
	public class CATPersistencyManager
	{
		private static readonly java.util.HashMap _databases = new java.util.HashMap();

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
