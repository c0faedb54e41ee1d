// Part of the maker's dialog framework (com.quavanex.catjdialog), used by 005 041.
using System.Windows.Forms;

namespace com.quavanex.catjdialog
{
	/// <summary>
	/// A drop-down list of texts, one of them selected (index -1: none); the user choosing one
	/// sends the notification "Activated".
	/// </summary>
	public class CATComboBox : CATDialog
	{
		private string[] _items = new string[0];

		public CATComboBox(CATDialog iParent, string iName)
			: base(iParent, iName, new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Anchor = AnchorStyles.Left | AnchorStyles.Right })
		{
			combo().SelectionChangeCommitted += (sender, e) => sendNotification("Activated", null);
		}

		private ComboBox combo() { return (ComboBox)getControl(); }

		/// <summary>Replaces the items; a null item shows as an empty line. The selection is cleared.</summary>
		public virtual void setItemList(string[] iItems)
		{
			_items = iItems == null ? new string[0] : iItems;
			combo().Items.Clear();
			foreach (string item in _items) combo().Items.Add(item ?? "");
		}

		public virtual int getSelectionIndex()
		{
			return combo().SelectedIndex;
		}

		/// <summary>Selects the item of the index; an index out of the list selects none.</summary>
		public virtual void setSelection(int iIndex)
		{
			combo().SelectedIndex = iIndex >= 0 && iIndex < _items.Length ? iIndex : -1;
		}

		/// <summary>The selected item, or null when none is.</summary>
		public virtual string getSelection()
		{
			int index = combo().SelectedIndex;
			return index >= 0 && index < _items.Length ? _items[index] : null;
		}
	}
}
