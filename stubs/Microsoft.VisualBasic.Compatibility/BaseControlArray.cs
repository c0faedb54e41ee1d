// Stands in for Microsoft.VisualBasic.Compatibility.VB6.BaseControlArray (VB6 compatibility library, not in Mono):
// a control array maps Short indexes to its controls, loads new elements as copies of an existing one and
// raises the array's events for whichever element fired.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    public abstract class BaseControlArray : Component, ISupportInitialize
    {
        private readonly SortedDictionary<short, object> controls = new SortedDictionary<short, object>();
        private readonly Dictionary<object, short> indices = new Dictionary<object, short>();

        protected BaseControlArray() { }

        protected BaseControlArray(IContainer Container) { Container.Add(this); }

        public void BeginInit() { }

        public void EndInit() { }

        protected virtual void HookUpControlEvents(object o) { }

        protected virtual void UnHookControlEvents(object o) { }

        protected object BaseGetItem(short Index)
        {
            if (!controls.TryGetValue(Index, out object o))
                throw new IndexOutOfRangeException("Control array element " + Index + " doesn't exist");
            return o;
        }

        protected short BaseGetIndex(object o)
        {
            return indices.TryGetValue(o, out short i) ? i : (short)-1;
        }

        protected void BaseSetIndex(object o, short Index)
        {
            if (indices.TryGetValue(o, out short old)) controls.Remove(old);
            else HookUpControlEvents(o);
            controls[Index] = o;
            indices[o] = Index;
        }

        public short Count() { return (short)controls.Count; }

        public short LBound() { foreach (short i in controls.Keys) return i; return 0; }

        public short UBound() { short u = -1; foreach (short i in controls.Keys) u = i; return u; }

        // Like VB6 Load: the new element copies the designer-set properties of the lowest element, sits in the
        // same container and is invisible until the code shows it.
        public void Load(short Index)
        {
            if (controls.ContainsKey(Index)) throw new ArgumentException("Object already loaded");
            Control src = (Control)BaseGetItem(LBound());
            Control ctl = (Control)Activator.CreateInstance(src.GetType());
            foreach (PropertyDescriptor p in TypeDescriptor.GetProperties(src))
            {
                if (p.IsReadOnly || p.Name == "Name" || p.Name == "Visible" || p.Name == "Parent" || p.Name == "Checked"
                    || p.SerializationVisibility == DesignerSerializationVisibility.Hidden || !p.ShouldSerializeValue(src))
                    continue;
                p.SetValue(ctl, p.GetValue(src));
            }
            ctl.Visible = false;
            if (src.Parent != null) src.Parent.Controls.Add(ctl);
            BaseSetIndex(ctl, Index);
        }

        public void Unload(short Index)
        {
            object o = BaseGetItem(Index);
            UnHookControlEvents(o);
            controls.Remove(Index);
            indices.Remove(o);
            Control c = o as Control;
            if (c != null)
            {
                if (c.Parent != null) c.Parent.Controls.Remove(c);
                c.Dispose();
            }
        }
    }
}
