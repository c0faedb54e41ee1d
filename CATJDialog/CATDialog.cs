// Part of the maker's dialog framework (com.quavanex.catjdialog), written from its callers (005 041).
using System.Windows.Forms;

namespace com.quavanex.catjdialog
{
	/// <summary>
	/// An element of a dialog, shown by a Windows Forms control placed in the control of its parent.
	/// Its path is the names from the top dialog down, joined by '/'.
	/// </summary>
	public class CATDialog
	{
		private readonly CATDialog _parent;
		private readonly string _name;
		private readonly Control _control;

		public CATDialog()
		{
		}

		public CATDialog(CATDialog iParent, string iName, Control iControl)
		{
			_parent = iParent;
			_name = iName;
			_control = iControl;
			if (_control != null)
			{
				_control.Name = iName;
				if (iParent != null && iParent._control != null) iParent.addControl(_control);
			}
		}

		private TableLayoutPanel _layout;

		/// <summary>
		/// Puts the control of a child where this element shows its children: one under the other, in
		/// the order they are added. A child that fills (a table, tabs, an inner dialog) gets a share
		/// of the height left, the others their own height.
		/// </summary>
		protected virtual void addControl(Control iChild)
		{
			if (_layout == null)
			{
				_layout = new TableLayoutPanel { ColumnCount = 1, Dock = DockStyle.Fill };
				_layout.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
				_control.Controls.Add(_layout);
			}
			_layout.RowStyles.Add(iChild.Dock == DockStyle.Fill ? new RowStyle(SizeType.Percent, 100) : new RowStyle(SizeType.AutoSize));
			_layout.Controls.Add(iChild, 0, _layout.RowCount++);
		}

		public virtual CATDialog getParent() { return _parent; }

		public virtual string getName() { return _name; }

		public virtual Control getControl() { return _control; }

		public virtual string getPath()
		{
			return _parent == null ? _name : _parent.getPath() + "/" + _name;
		}

		/// <summary>The session of the top dialog, else the current one.</summary>
		public virtual com.quavanex.catjsystem.CATSession getSession()
		{
			return _parent != null ? _parent.getSession() : com.quavanex.catjsystem.CATSession.getCurrentSession();
		}

		public virtual object MemberwiseClone()
		{
			return base.MemberwiseClone();
		}
	}
}
