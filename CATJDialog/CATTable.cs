// Part of the maker's dialog framework (com.quavanex.catjdialog), used by 005 041.
using System.Windows.Forms;

namespace com.quavanex.catjdialog
{
	/// <summary>
	/// A table showing a CATKeyTableModel, one row per key. A click on a cell makes it the
	/// selection (row key and column) and sends the notification "CellSelect"; rows can be marked
	/// selected by key.
	/// </summary>
	public class CATTable : CATDialog
	{
		private CATKeyTableModel _model;
		private CATCellSelection _selection;

		public CATTable(CATDialog iParent, string iName)
			: base(iParent, iName, new ListView { View = View.Details, FullRowSelect = true, MultiSelect = true, Dock = DockStyle.Fill })
		{
			list().MouseClick += (sender, e) =>
			{
				ListViewHitTestInfo hit = list().HitTest(e.Location);
				if (hit.Item != null && hit.SubItem != null)
				{
					_selection = new CATCellSelection((string)hit.Item.Tag, hit.Item.SubItems.IndexOf(hit.SubItem));
					sendNotification("CellSelect", null);
				}
			};
		}

		private ListView list() { return (ListView)getControl(); }

		public virtual CATKeyTableModel getKeyModel() { return _model; }

		public virtual void setKeyModel(CATKeyTableModel iModel)
		{
			if (_model != null) _model.removeTable(this);
			_model = iModel;
			if (_model != null) _model.addTable(this);
			refresh();
		}

		public virtual CATCellSelection getSelection() { return _selection; }

		public virtual void setSelection(CATCellSelection iSelection) { _selection = iSelection; }

		/// <summary>Marks the rows of the keys as selected; null selects none.</summary>
		public virtual void setSelectedKeys(string[] iKeys)
		{
			foreach (ListViewItem item in list().Items)
				item.Selected = iKeys != null && System.Array.IndexOf(iKeys, item.Tag) >= 0;
		}

		/// <summary>Tables whose model changed during the callback running; null while none runs.</summary>
		private static java.util.Vector _pending;

		/// <summary>Runs a callback, then redraws the tables whose model changed in it, so they show all it changed.</summary>
		internal static void runCallback(System.Action iCallback)
		{
			if (_pending != null)
			{
				iCallback();
				return;
			}
			_pending = new java.util.Vector();
			try
			{
				iCallback();
			}
			finally
			{
				java.util.Vector pending = _pending;
				_pending = null;
				for (int i = 0; i < pending.size(); i++) ((CATTable)pending.elementAt(i)).refresh();
			}
		}

		/// <summary>Redraws the table now, or when the callback running ends.</summary>
		internal virtual void refreshContent()
		{
			if (_pending == null) refresh();
			else if (!_pending.contains(this)) _pending.addElement(this);
		}

		/// <summary>Rebuilds columns and rows from the model.</summary>
		internal virtual void refresh()
		{
			ListView view = list();
			view.BeginUpdate();
			view.Columns.Clear();
			view.Items.Clear();
			if (_model != null)
			{
				int columns = _model.getColumnCount();
				for (int c = 0; c < columns; c++)
				{
					int alignment = _model.getColumnAlignment(c);
					view.Columns.Add(_model.getColumnTitle(c), _model.getColumnWidth(c) * 8,
						alignment == 1 ? HorizontalAlignment.Center : alignment == 2 ? HorizontalAlignment.Right : HorizontalAlignment.Left);
				}
				string[] keys = new string[_model.getKeyCount()];
				_model.getKeys(0, keys);
				foreach (string key in keys)
				{
					ListViewItem item = new ListViewItem(columns > 0 ? _model.getCell(key, 0) : "") { Tag = key };
					for (int c = 1; c < columns; c++) item.SubItems.Add(_model.getCell(key, c));
					view.Items.Add(item);
				}
			}
			view.EndUpdate();
		}
	}
}
