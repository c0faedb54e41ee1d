// Part of the maker's dialog framework (com.quavanex.catjdialog), used by 005 041.
using System.Windows.Forms;

namespace com.quavanex.catjdialog
{
	/// <summary>A push button; a click sends the notification "Activated".</summary>
	public class CATButton : CATDialog
	{
		public CATButton(CATDialog iParent, string iName) : base(iParent, iName, new Button { AutoSize = true, Text = iName })
		{
			getControl().Click += (sender, e) => sendNotification("Activated", null);
		}

		public virtual void setEnable(bool iEnable)
		{
			getControl().Enabled = iEnable;
		}
	}
}
