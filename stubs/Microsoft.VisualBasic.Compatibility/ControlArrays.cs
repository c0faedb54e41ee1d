// Stands in for the control arrays of Microsoft.VisualBasic.Compatibility.VB6 (VB6 compatibility library, not in
// Mono): typed Item/GetIndex/SetIndex over BaseControlArray, and the element events the program handles, raised by
// the array with the element as sender.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    [ProvideProperty("Index", typeof(Button))]
    public class ButtonArray : BaseControlArray, IExtenderProvider
    {
        public ButtonArray() { }

        public ButtonArray(IContainer Container) : base(Container) { }

        /// <summary>
        /// Only Click is relayed by this stub's ButtonArray, while the library's ButtonArray also
        /// raises the Button's other events (such as Enter, Leave and KeyPress), each with the
        /// element as sender.
        /// </summary>
        public event EventHandler Click;

        private void OnClick(object sender, EventArgs e) { Click?.Invoke(sender, e); }

        public bool CanExtend(object target) { return target is Button; }

        public Button this[short Index] { get { return (Button)BaseGetItem(Index); } }

        public short GetIndex(Button o) { return BaseGetIndex(o); }

        public void SetIndex(Button o, short Index) { BaseSetIndex(o, Index); }

        protected override void HookUpControlEvents(object o) { Button c = (Button)o; c.Click += OnClick; }

        protected override void UnHookControlEvents(object o) { Button c = (Button)o; c.Click -= OnClick; }
    }

    /// <summary>
    /// This stub's CheckBoxArray relays no element events, and neither do the GroupBox, Label,
    /// Panel and PictureBox arrays below; the library's arrays raise their controls' events with
    /// the element as sender.
    /// </summary>
    [ProvideProperty("Index", typeof(CheckBox))]
    public class CheckBoxArray : BaseControlArray, IExtenderProvider
    {
        public CheckBoxArray() { }

        public CheckBoxArray(IContainer Container) : base(Container) { }

        public bool CanExtend(object target) { return target is CheckBox; }

        public CheckBox this[short Index] { get { return (CheckBox)BaseGetItem(Index); } }

        public short GetIndex(CheckBox o) { return BaseGetIndex(o); }

        public void SetIndex(CheckBox o, short Index) { BaseSetIndex(o, Index); }
    }

    [ProvideProperty("Index", typeof(ComboBox))]
    public class ComboBoxArray : BaseControlArray, IExtenderProvider
    {
        public ComboBoxArray() { }

        public ComboBoxArray(IContainer Container) : base(Container) { }

        public event KeyPressEventHandler KeyPress;

        private void OnKeyPress(object sender, KeyPressEventArgs e) { KeyPress?.Invoke(sender, e); }

        public bool CanExtend(object target) { return target is ComboBox; }

        public ComboBox this[short Index] { get { return (ComboBox)BaseGetItem(Index); } }

        public short GetIndex(ComboBox o) { return BaseGetIndex(o); }

        public void SetIndex(ComboBox o, short Index) { BaseSetIndex(o, Index); }

        protected override void HookUpControlEvents(object o) { ComboBox c = (ComboBox)o; c.KeyPress += OnKeyPress; }

        protected override void UnHookControlEvents(object o) { ComboBox c = (ComboBox)o; c.KeyPress -= OnKeyPress; }
    }

    [ProvideProperty("Index", typeof(GroupBox))]
    public class GroupBoxArray : BaseControlArray, IExtenderProvider
    {
        public GroupBoxArray() { }

        public GroupBoxArray(IContainer Container) : base(Container) { }

        public bool CanExtend(object target) { return target is GroupBox; }

        public GroupBox this[short Index] { get { return (GroupBox)BaseGetItem(Index); } }

        public short GetIndex(GroupBox o) { return BaseGetIndex(o); }

        public void SetIndex(GroupBox o, short Index) { BaseSetIndex(o, Index); }
    }

    [ProvideProperty("Index", typeof(Label))]
    public class LabelArray : BaseControlArray, IExtenderProvider
    {
        public LabelArray() { }

        public LabelArray(IContainer Container) : base(Container) { }

        public bool CanExtend(object target) { return target is Label; }

        public Label this[short Index] { get { return (Label)BaseGetItem(Index); } }

        public short GetIndex(Label o) { return BaseGetIndex(o); }

        public void SetIndex(Label o, short Index) { BaseSetIndex(o, Index); }
    }

    [ProvideProperty("Index", typeof(Panel))]
    public class PanelArray : BaseControlArray, IExtenderProvider
    {
        public PanelArray() { }

        public PanelArray(IContainer Container) : base(Container) { }

        public bool CanExtend(object target) { return target is Panel; }

        public Panel this[short Index] { get { return (Panel)BaseGetItem(Index); } }

        public short GetIndex(Panel o) { return BaseGetIndex(o); }

        public void SetIndex(Panel o, short Index) { BaseSetIndex(o, Index); }
    }

    [ProvideProperty("Index", typeof(PictureBox))]
    public class PictureBoxArray : BaseControlArray, IExtenderProvider
    {
        public PictureBoxArray() { }

        public PictureBoxArray(IContainer Container) : base(Container) { }

        public bool CanExtend(object target) { return target is PictureBox; }

        public PictureBox this[short Index] { get { return (PictureBox)BaseGetItem(Index); } }

        public short GetIndex(PictureBox o) { return BaseGetIndex(o); }

        public void SetIndex(PictureBox o, short Index) { BaseSetIndex(o, Index); }
    }

    [ProvideProperty("Index", typeof(RadioButton))]
    public class RadioButtonArray : BaseControlArray, IExtenderProvider
    {
        public RadioButtonArray() { }

        public RadioButtonArray(IContainer Container) : base(Container) { }

        public event EventHandler CheckedChanged;

        private void OnCheckedChanged(object sender, EventArgs e) { CheckedChanged?.Invoke(sender, e); }

        public bool CanExtend(object target) { return target is RadioButton; }

        public RadioButton this[short Index] { get { return (RadioButton)BaseGetItem(Index); } }

        public short GetIndex(RadioButton o) { return BaseGetIndex(o); }

        public void SetIndex(RadioButton o, short Index) { BaseSetIndex(o, Index); }

        protected override void HookUpControlEvents(object o) { RadioButton c = (RadioButton)o; c.CheckedChanged += OnCheckedChanged; }

        protected override void UnHookControlEvents(object o) { RadioButton c = (RadioButton)o; c.CheckedChanged -= OnCheckedChanged; }
    }

    [ProvideProperty("Index", typeof(TextBox))]
    public class TextBoxArray : BaseControlArray, IExtenderProvider
    {
        public TextBoxArray() { }

        public TextBoxArray(IContainer Container) : base(Container) { }

        public event KeyEventHandler KeyDown;

        private void OnKeyDown(object sender, KeyEventArgs e) { KeyDown?.Invoke(sender, e); }

        public event KeyPressEventHandler KeyPress;

        private void OnKeyPress(object sender, KeyPressEventArgs e) { KeyPress?.Invoke(sender, e); }

        public event EventHandler Leave;

        private void OnLeave(object sender, EventArgs e) { Leave?.Invoke(sender, e); }

        public event EventHandler TextChanged;

        private void OnTextChanged(object sender, EventArgs e) { TextChanged?.Invoke(sender, e); }

        public bool CanExtend(object target) { return target is TextBox; }

        public TextBox this[short Index] { get { return (TextBox)BaseGetItem(Index); } }

        public short GetIndex(TextBox o) { return BaseGetIndex(o); }

        public void SetIndex(TextBox o, short Index) { BaseSetIndex(o, Index); }

        protected override void HookUpControlEvents(object o) { TextBox c = (TextBox)o; c.KeyDown += OnKeyDown; c.KeyPress += OnKeyPress; c.Leave += OnLeave; c.TextChanged += OnTextChanged; }

        protected override void UnHookControlEvents(object o) { TextBox c = (TextBox)o; c.KeyDown -= OnKeyDown; c.KeyPress -= OnKeyPress; c.Leave -= OnLeave; c.TextChanged -= OnTextChanged; }
    }

    [ProvideProperty("Index", typeof(ToolStripMenuItem))]
    public class ToolStripMenuItemArray : BaseControlArray, IExtenderProvider
    {
        public ToolStripMenuItemArray() { }

        public ToolStripMenuItemArray(IContainer Container) : base(Container) { }

        public event EventHandler Click;

        private void OnClick(object sender, EventArgs e) { Click?.Invoke(sender, e); }

        public bool CanExtend(object target) { return target is ToolStripMenuItem; }

        public ToolStripMenuItem this[short Index] { get { return (ToolStripMenuItem)BaseGetItem(Index); } }

        public short GetIndex(ToolStripMenuItem o) { return BaseGetIndex(o); }

        public void SetIndex(ToolStripMenuItem o, short Index) { BaseSetIndex(o, Index); }

        protected override void HookUpControlEvents(object o) { ToolStripMenuItem c = (ToolStripMenuItem)o; c.Click += OnClick; }

        protected override void UnHookControlEvents(object o) { ToolStripMenuItem c = (ToolStripMenuItem)o; c.Click -= OnClick; }
    }
}
