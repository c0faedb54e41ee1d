// helper-issue12: part of the maker's framework, written from its callers in 016.
namespace com.quavanex.catjsystem
{
	/// <summary>
	/// Settings of an environment, grouped in repositories. A repository is the file
	/// "&lt;repository&gt;.CATSettings" of "key=value" lines in the directory named by the environment
	/// value CATUserSettingPath (the user's home directory when unset). A missing file or key gives
	/// the default value.
	/// </summary>
	public class CATSetting
	{
		private readonly catjsyenv.CATEnvironment _env;
		private readonly bool _readOnly;

		public CATSetting(catjsyenv.CATEnvironment env, bool readOnly)
		{
			_env = env;
			_readOnly = readOnly;
		}

		private string file(string repository)
		{
			string dir = _env == null ? null : _env.getValue("CATUserSettingPath", null);
			if (dir == null) dir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.UserProfile);
			return System.IO.Path.Combine(dir, repository + ".CATSettings");
		}

		public virtual string getString(string repository, string key, string defaultValue)
		{
			string path = file(repository);
			try
			{
				if (!System.IO.File.Exists(path)) return defaultValue;
				foreach (string line in System.IO.File.ReadAllLines(path))
				{
					int eq = line.IndexOf('=');
					if (eq > 0 && line.Substring(0, eq).Trim() == key) return line.Substring(eq + 1);
				}
				return defaultValue;
			}
			catch (System.IO.IOException e)
			{
				throw new catjsysetting.CATSettingException("Cannot read setting repository " + path + ": " + e.Message);
			}
		}
	}
}
