// Part of the maker's dialog framework (com.quavanex.catjdialog), used by 041.
using System.Windows.Forms;

namespace com.quavanex.catjdialog
{
	/// <summary>A box the user ticks.</summary>
	public class CATCheckBox : CATDialog
	{
		public CATCheckBox(CATDialog iParent, string iName) : base(iParent, iName, new CheckBox { AutoSize = true, Text = iName })
		{
		}

		public virtual bool getState()
		{
			return ((CheckBox)getControl()).Checked;
		}
	}
}
