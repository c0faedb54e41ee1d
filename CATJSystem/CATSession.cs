// Part of the maker's framework (com.quavanex.catjsystem), used by 005 006 008 014 016 017 028 031 033 041.
namespace com.quavanex.catjsystem
{
	/// <summary>
	/// A user session: its environment, its properties (kept, or volatile ones that are not saved
	/// with the session) and listeners told when it closes. The current session is per thread.
	/// </summary>
	public class CATSession
	{
		[System.ThreadStatic] private static CATSession _current;
		private readonly java.util.Hashtable _properties = new java.util.Hashtable();
		private readonly java.util.Hashtable _volatileProperties = new java.util.Hashtable();
		private readonly java.util.Vector _listeners = new java.util.Vector();
		private readonly catjsypo.CATIUser _user;
		private readonly string _language;
		private readonly catjsyenv.CATEnvironment _env;
		private readonly catjsypo.CATPO _po;
		private CATMessageCatalog _messageCatalog;

		public CATSession(catjsypo.CATIUser user, string lang, string envName, catjsypo.CATPO po)
		{
			_user = user;
			_language = lang;
			_env = catjsyenv.CATEnvironment.getEnvironment(envName);
			_po = po;
		}

		public CATSession(catjsyenv.CATEnvironment env)
		{
			_env = env;
		}

		public static CATSession getCurrentSession() { return _current; }

		public static void setCurrentSession(CATSession session) { _current = session; }

		public virtual catjsyenv.CATEnvironment getEnv() { return _env; }

		public virtual catjsypo.CATIUser getUser() { return _user; }

		public virtual string getLanguage() { return _language; }

		public virtual catjsypo.CATPO getPO() { return _po; }

		/// <summary>The texts of the user interface in the session's language, made on first use.</summary>
		public virtual CATMessageCatalog getMessageCatalog()
		{
			lock (this)
			{
				if (_messageCatalog == null) _messageCatalog = new CATMessageCatalog(_env, _language);
				return _messageCatalog;
			}
		}

		/// <summary>A volatile property hides a kept one of the same name.</summary>
		public virtual object getProperty(string name)
		{
			object value = _volatileProperties.get(name);
			return value != null ? value : _properties.get(name);
		}

		public virtual void setProperty(string name, object value)
		{
			if (value == null) _properties.remove(name); else _properties.put(name, value);
		}

		public virtual void setVolatileProperty(string name, object value)
		{
			if (value == null) _volatileProperties.remove(name); else _volatileProperties.put(name, value);
		}

		public virtual void addSessionListener(CATISessionListener listener)
		{
			if (!_listeners.contains(listener)) _listeners.addElement(listener);
		}

		public virtual void removeSessionListener(CATISessionListener listener)
		{
			_listeners.removeElement(listener);
		}

		/// <summary>Tells every listener, then forgets the properties.</summary>
		public virtual void close()
		{
			java.util.Vector listeners = (java.util.Vector)_listeners.MemberwiseClone();
			for (int i = 0; i < listeners.size(); i++) ((CATISessionListener)listeners.elementAt(i)).close(this);
			_listeners.removeAllElements();
			_volatileProperties.clear();
			_properties.clear();
			if (_current == this) _current = null;
		}
	}
}
