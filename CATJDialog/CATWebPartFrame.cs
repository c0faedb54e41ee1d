// Part of the maker's dialog framework (com.quavanex.catjdialog), used by 005 041.
using System.Windows.Forms;

namespace com.quavanex.catjdialog
{
	/// <summary>A titled frame grouping the elements placed in it, as high as they are (or filling, when one of them fills).</summary>
	public class CATWebPartFrame : CATDialog
	{
		public CATWebPartFrame(CATDialog iParent, string iName) : base(iParent, iName, new GroupBox { Text = iName, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, Anchor = AnchorStyles.Left | AnchorStyles.Right })
		{
		}
	}
}
