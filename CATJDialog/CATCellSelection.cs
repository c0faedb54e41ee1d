// Part of the maker's dialog framework (com.quavanex.catjdialog), used by 005 041.
namespace com.quavanex.catjdialog
{
	/// <summary>The cell of a table the user chose: the key of its row and its column.</summary>
	public class CATCellSelection
	{
		public string _key;
		public int _column;

		public CATCellSelection(string iKey, int iColumn)
		{
			_key = iKey;
			_column = iColumn;
		}
	}
}
