// Part of the maker's framework, used by 016.
namespace com.quavanex.catjsystem
{
	/// <summary>
	/// Settings of an environment, grouped in repositories. A repository is the file
	/// "&lt;repository&gt;.CATSettings" of "key=value" lines in the directory named by the environment
	/// value CATUserSettingPath (the user's home directory when unset). A missing file or key gives
	/// the default value. Values set are kept in memory, seen by getString, until saveRepo writes
	/// the repository.
	/// </summary>
	public class CATSetting
	{
		private readonly catjsyenv.CATEnvironment _env;
		private readonly bool _userLevel;   // every caller passes true; the repositories are the same either way
		private readonly java.util.Hashtable _pending = new java.util.Hashtable();   // repository -> (key -> value or REMOVED)
		private static readonly object REMOVED = new object();

		public CATSetting(catjsyenv.CATEnvironment env, bool userLevel)
		{
			_env = env;
			_userLevel = userLevel;
		}

		private string file(string repository)
		{
			string dir = _env == null ? null : _env.getValue("CATUserSettingPath", null);
			if (dir == null) dir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.UserProfile);
			return System.IO.Path.Combine(dir, repository + ".CATSettings");
		}

		public virtual string getString(string repository, string key, string defaultValue)
		{
			java.util.Hashtable pending = (java.util.Hashtable)_pending.get(repository);
			if (pending != null && pending.containsKey(key))
				return pending.get(key) == REMOVED ? defaultValue : (string)pending.get(key);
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
	
		/// <summary>Sets (null: removes) a value; flags are not used. Written by saveRepo.</summary>
		public virtual void setString(string repository, string key, string value, int flags)
		{
			java.util.Hashtable pending = (java.util.Hashtable)_pending.get(repository);
			if (pending == null) _pending.put(repository, pending = new java.util.Hashtable());
			pending.put(key, value == null ? REMOVED : (object)value);
		}

		/// <summary>Writes the repository file: its lines with the values set since it was read.</summary>
		public virtual void saveRepo(string repository)
		{
			java.util.Hashtable pending = (java.util.Hashtable)_pending.get(repository);
			if (pending == null)
				return;
			string path = file(repository);
			try
			{
				System.Collections.Generic.List<string> lines = new System.Collections.Generic.List<string>();
				if (System.IO.File.Exists(path))
					foreach (string line in System.IO.File.ReadAllLines(path))
					{
						int eq = line.IndexOf('=');
						if (eq <= 0 || !pending.containsKey(line.Substring(0, eq).Trim())) lines.Add(line);
					}
				java.util.Enumeration keys = pending.keys();
				while (keys.hasMoreElements())
				{
					string key = (string)keys.nextElement();
					if (pending.get(key) != REMOVED) lines.Add(key + "=" + pending.get(key));
				}
				System.IO.File.WriteAllLines(path, lines.ToArray());
				_pending.remove(repository);
			}
			catch (System.Exception e) when (e is System.IO.IOException || e is System.UnauthorizedAccessException)
			{
				throw new catjsysetting.CATSettingException("Cannot write setting repository " + path + ": " + e.Message);
			}
		}
	}
}
