// Part of the maker's dialog framework (com.quavanex.catjdialog), used by 005 041.
using System.Windows.Forms;

namespace com.quavanex.catjdialog
{
	/// <summary>A text shown in a dialog.</summary>
	public class CATLabel : CATDialog
	{
		public CATLabel(CATDialog iParent, string iName) : base(iParent, iName, new Label { AutoSize = true })
		{
		}
	}
}
