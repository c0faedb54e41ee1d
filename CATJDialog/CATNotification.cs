// Part of the maker's dialog framework (com.quavanex.catjdialog), used by 005 041.
namespace com.quavanex.catjdialog
{
	/// <summary>What happened to a dialog element, passed to the callbacks onX(dialog, notification, data).</summary>
	public class CATNotification
	{
		private readonly string _name;

		public CATNotification(string iName)
		{
			_name = iName;
		}

		public virtual string getName() { return _name; }
	}
}
