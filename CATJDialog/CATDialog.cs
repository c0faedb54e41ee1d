// Part of the maker's dialog framework (com.quavanex.catjdialog), used by 005 041.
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
		/// the order they are added. A child that fills (a table, tabs, an inner dialog, a frame holding
		/// one of these) gets a share of the height left, the others their own height.
		/// </summary>
		protected virtual void addControl(Control iChild)
		{
			if (_layout == null)
			{
				_layout = _control.AutoSize ? new TableLayoutPanel { Dock = DockStyle.Top, AutoSize = true } : new TableLayoutPanel { Dock = DockStyle.Fill };
				_layout.ColumnCount = 1;
				_layout.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
				_control.Controls.Add(_layout);
			}
			if (iChild.Dock == DockStyle.Fill && _control.Dock != DockStyle.Fill && _parent != null && _parent._layout != null)
			{
				_control.AutoSize = false;
				_control.Dock = _layout.Dock = DockStyle.Fill;
				_parent._layout.RowStyles[_parent._layout.GetRow(_control)] = new RowStyle(SizeType.Percent, 100);
			}
			_layout.RowStyles.Add(iChild.Dock == DockStyle.Fill ? new RowStyle(SizeType.Percent, 100) : new RowStyle(SizeType.AutoSize));
			_layout.Controls.Add(iChild, 0, _layout.RowCount++);
		}

		public virtual CATDialog getParent() { return _parent; }

		public virtual string getName() { return _name; }

		public virtual Control getControl() { return _control; }

		/// <summary>Shows the title on the element; a dialog shown in a tab also titles its tab.</summary>
		public virtual void setTitle(string iTitle)
		{
			_control.Text = iTitle;
			if (_control.Parent is TabPage) _control.Parent.Text = iTitle;
		}

		private readonly System.Collections.Generic.Dictionary<string, System.Action<CATDialog, CATNotification, object>> _callbacks =
			new System.Collections.Generic.Dictionary<string, System.Action<CATDialog, CATNotification, object>>();

		/// <summary>Has the notification of this element call the method of the target as iMethod(this, notification, data).</summary>
		public virtual void addCallback(string iNotification, object iTarget, string iMethod)
		{
			_callbacks[iNotification] = (System.Action<CATDialog, CATNotification, object>)System.Delegate.CreateDelegate(
				typeof(System.Action<CATDialog, CATNotification, object>), iTarget, iMethod);
		}

		/// <summary>Calls the callback joined to the notification, if there is one.</summary>
		protected virtual void sendNotification(string iNotification, object iData)
		{
			System.Action<CATDialog, CATNotification, object> callback;
			if (_callbacks.TryGetValue(iNotification, out callback)) CATTable.runCallback(() => callback(this, new CATNotification(iNotification), iData));
		}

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
