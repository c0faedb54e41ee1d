// Part of the maker's dialog framework (com.quavanex.catjdialog), written from its callers (005 041).
using System.Windows.Forms;

namespace com.quavanex.catjdialog
{
	/// <summary>A titled frame grouping the elements placed in it.</summary>
	public class CATWebPartFrame : CATDialog
	{
		public CATWebPartFrame(CATDialog iParent, string iName) : base(iParent, iName, new GroupBox { Text = iName, Dock = DockStyle.Fill })
		{
		}
	}
}
