// Part of the maker's dialog framework (com.quavanex.catjdialog), used by 005 041.
using System.Windows.Forms;

namespace com.quavanex.catjdialog
{
	/// <summary>Tabs, one per child dialog, each named after its dialog; choosing a tab sends the notification "Activated".</summary>
	public class CATTabPage : CATDialog
	{
		public CATTabPage(CATDialog iParent, string iName) : base(iParent, iName, new TabControl { Dock = DockStyle.Fill })
		{
			((TabControl)getControl()).SelectedIndexChanged += (sender, e) => sendNotification("Activated", null);
		}

		/// <summary>Each child dialog gets a tab of its own name.</summary>
		protected override void addControl(Control iChild)
		{
			TabPage tab = new TabPage(iChild.Name) { Name = iChild.Name };
			tab.Controls.Add(iChild);
			((TabControl)getControl()).TabPages.Add(tab);
		}

		/// <summary>The name of the selected tab, or null when there is none.</summary>
		public virtual string getSelection()
		{
			TabPage tab = ((TabControl)getControl()).SelectedTab;
			return tab == null ? null : tab.Name;
		}

		public virtual void removeTab(string iName)
		{
			((TabControl)getControl()).TabPages.RemoveByKey(iName);
		}
	}
}
