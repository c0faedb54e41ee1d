// Part of the maker's framework (com.quavanex.catjsystem.catjsyenv), used by 005 014 016 026 031 033 041.
namespace com.quavanex.catjsystem.catjsyenv
{
	/// <summary>
	/// A named environment: variables of its own (read from the file of that name when there is
	/// one, "name=value" lines, and written back by save), then the process environment.
	/// CATInstallPath also comes from the install path given on the command line
	/// (v5jsybase.Environment, -DCATInstallPath=...).
	/// </summary>
	public class CATEnvironment
	{
		private static readonly java.util.Hashtable _environments = new java.util.Hashtable();
		private readonly string _name;
		private readonly java.util.Hashtable _values = new java.util.Hashtable();
		private readonly java.util.Vector _deleted = new java.util.Vector();

		public CATEnvironment(string name)
		{
			_name = name;
			if (name != null && System.IO.File.Exists(name))
				foreach (string line in System.IO.File.ReadAllLines(name))
				{
					int eq = line.IndexOf('=');
					if (eq > 0 && !line.StartsWith("#")) _values.put(line.Substring(0, eq).Trim(), line.Substring(eq + 1).Trim());
				}
		}

		/// <summary>The one environment of a name in this process (null name: the process environment alone).</summary>
		public static CATEnvironment getEnvironment(string name)
		{
			lock (_environments)
			{
				string key = name ?? "";
				CATEnvironment env = (CATEnvironment)_environments.get(key);
				if (env == null) _environments.put(key, env = new CATEnvironment(name));
				return env;
			}
		}

		public virtual string getName() { return _name; }

		public virtual string getValue(string name, string defaultValue)
		{
			string value = (string)_values.get(name);
			if (value == null && !_deleted.contains(name))
			{
				value = System.Environment.GetEnvironmentVariable(name);
				if (value == null && name == "CATInstallPath") value = com.quavanex.v5jsystem.v5jsybase.Environment.getConcatenation();
			}
			return value != null ? value : defaultValue;
		}

		public virtual void setValue(string name, string value)
		{
			_values.put(name, value);
			_deleted.removeElement(name);
		}

		public virtual void delVariable(string name)
		{
			_values.remove(name);
			if (!_deleted.contains(name)) _deleted.addElement(name);
		}

		/// <summary>Writes the own variables back to the environment file.</summary>
		public virtual void save()
		{
			if (_name == null) throw new CATEnvException("environment has no file to save to");
			try
			{
				System.Text.StringBuilder sb = new System.Text.StringBuilder();
				for (java.util.Enumeration e = _values.keys(); e.hasMoreElements(); )
				{
					string key = (string)e.nextElement();
					sb.Append(key).Append('=').Append(_values.get(key)).Append('\n');
				}
				System.IO.File.WriteAllText(_name, sb.ToString());
			}
			catch (System.Exception e)
			{
				throw new CATEnvException("cannot save environment " + _name + ": " + e.Message);
			}
		}
	}
}
