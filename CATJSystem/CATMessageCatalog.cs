// Part of the maker's framework (com.quavanex.catjsystem), used by 005 041.
namespace com.quavanex.catjsystem
{
	/// <summary>
	/// Texts of the user interface by catalog and key. A catalog is the file
	/// "resources/msgcatalog/&lt;catalog&gt;_&lt;language&gt;.properties" (else "&lt;catalog&gt;.properties")
	/// found along CATInstallPath, read once; a missing catalog or key gives null.
	/// </summary>
	public class CATMessageCatalog
	{
		private readonly catjsyenv.CATEnvironment _env;
		private readonly string _language;
		private readonly java.util.Hashtable _catalogs = new java.util.Hashtable();

		public CATMessageCatalog(catjsyenv.CATEnvironment env, string language)
		{
			_env = env;
			_language = language;
		}

		public virtual string get(string catalog, string key)
		{
			java.util.Properties texts;
			lock (_catalogs)
			{
				texts = (java.util.Properties)_catalogs.get(catalog);
				if (texts == null) _catalogs.put(catalog, texts = load(catalog));
			}
			return texts.getProperty(key);
		}

		private java.util.Properties load(string catalog)
		{
			java.util.Properties texts = new java.util.Properties();
			string installPath = _env == null ? null : _env.getValue("CATInstallPath", null);
			string dir = "resources" + java.io.File.separator + "msgcatalog" + java.io.File.separator;
			java.io.File file = _language == null ? null : CATUtilities.searchFile(installPath, dir + catalog + "_" + _language + ".properties");
			if (file == null) file = CATUtilities.searchFile(installPath, dir + catalog + ".properties");
			if (file != null)
			{
				java.io.InputStream input = new java.io.FileInputStream(file);
				try { texts.load(input); } finally { input.close(); }
			}
			return texts;
		}
	}
}
