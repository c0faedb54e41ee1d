// Part of the maker's dialog framework (com.quavanex.catjdialog), written from its callers (005 041).
using System.Windows.Forms;

namespace com.quavanex.catjdialog
{
	/// <summary>
	/// A dialog written by the application: a window when it has no parent, else a panel in its
	/// parent. Its texts come from the message catalog of its name.
	/// </summary>
	public class CATUserDialog : CATDialog
	{
		private readonly string _catalog;
		private readonly com.quavanex.catjsystem.CATSession _session;

		public CATUserDialog()
		{
		}

		public CATUserDialog(CATDialog iParent, string iName, string iCatalog)
			: base(iParent, iName, iParent == null ? (Control)new Form() : new Panel { Dock = DockStyle.Fill, AutoScroll = true })
		{
			_catalog = iCatalog;
			_session = com.quavanex.catjsystem.CATSession.getCurrentSession();
			if (getControl() is Form form) form.Text = iName;
		}

		public virtual string getCatalog() { return _catalog; }

		/// <summary>The session the dialog was made in (that of its parent when it has one).</summary>
		public override com.quavanex.catjsystem.CATSession getSession()
		{
			return getParent() != null ? getParent().getSession() : (_session ?? base.getSession());
		}
	}
}
