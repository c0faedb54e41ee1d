// Part of the maker's dialog framework (com.quavanex.catjdialog), used by 005 041.
using System.Windows.Forms;

namespace com.quavanex.catjdialog
{
	/// <summary>A one-line text the user edits.</summary>
	public class CATTextField : CATDialog
	{
		public CATTextField(CATDialog iParent, string iName) : base(iParent, iName, new TextBox { Anchor = AnchorStyles.Left | AnchorStyles.Right })
		{
		}

		public virtual string getText()
		{
			return getControl().Text;
		}

		public virtual void setText(string iText)
		{
			getControl().Text = iText;
		}
	}
}
