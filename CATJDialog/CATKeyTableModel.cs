// Part of the maker's dialog framework (com.quavanex.catjdialog), used by 005 041.
namespace com.quavanex.catjdialog
{
	/// <summary>
	/// The rows of a table, one per key, and their cells by column. Subclasses give the content;
	/// refreshContent redraws the tables showing the model (in a callback, once it ends).
	/// </summary>
	public class CATKeyTableModel
	{
		private readonly java.util.Vector _tables = new java.util.Vector();

		public CATKeyTableModel()
		{
		}

		internal virtual void addTable(CATTable iTable)
		{
			if (!_tables.contains(iTable)) _tables.addElement(iTable);
		}

		internal virtual void removeTable(CATTable iTable)
		{
			_tables.removeElement(iTable);
		}

		public virtual int getColumnCount() { return 0; }

		/// <summary>Width of the column in characters.</summary>
		public virtual int getColumnWidth(int iColumn) { return 20; }

		/// <summary>0 left, 1 centre, 2 right.</summary>
		public virtual int getColumnAlignment(int iColumn) { return 0; }

		public virtual string getColumnTitle(int iColumn) { return ""; }

		public virtual int getKeyCount() { return 0; }

		/// <summary>Fills oKeys with the keys from the offset on, in row order.</summary>
		public virtual void getKeys(int offset, string[] oKeys) { }

		public virtual string getCell(string iKey, int iColumn) { return ""; }

		/// <summary>The address a link cell leads to ("" when none).</summary>
		public virtual string getLink(string iKey, int iColumn) { return ""; }

		/// <summary>The kind of the cell: 0 text, 4 link.</summary>
		public virtual int getType(string iKey, int iColumn) { return 0; }

		/// <summary>Where a link opens (0 in place).</summary>
		public virtual int getLinkTarget(string iKey, int iColumn) { return 0; }

		public virtual void refreshContent()
		{
			for (int i = 0; i < _tables.size(); i++) ((CATTable)_tables.elementAt(i)).refreshContent();
		}

		public virtual object MemberwiseClone()
		{
			return base.MemberwiseClone();
		}
	}
}
