// Part of the maker's framework, used by 016 (CATServiceSessionTable).
namespace com.quavanex.catjsystem.catjsypo
{
	/// <summary>
	/// The persistent-object server ("CATJsyPO" for CATServerManager). It keeps one user object per
	/// login name for as long as the server lives.
	/// </summary>
	public class CATPO : CATServer
	{
		private readonly java.util.Hashtable _users = new java.util.Hashtable();

		public virtual CATIUser getUserFromID(string id)
		{
			lock (_users)
			{
				CATIUser user = (CATIUser)_users.get(id);
				if (user == null) _users.put(id, user = new User(id));
				return user;
			}
		}

		private class User : CATIUser
		{
			private readonly string _id;
			public User(string id) { _id = id; }
			public virtual string getID() => _id;
			public override string ToString() => _id;
		}
	}
}
