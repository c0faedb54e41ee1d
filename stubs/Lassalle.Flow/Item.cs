// Stands in for Lassalle.Flow.Item (with Item.ChildrenCollection), the common base of the nodes and links
// of the Lassalle.Flow diagram library (AddFlow for .NET), and for the named user properties an item carries.
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Lassalle.Flow
{
    /// <summary>A node or a link of a diagram.</summary>
    public abstract class Item
    {
        internal AddFlow owner;
        private readonly ItemPropertyCollection properties = new ItemPropertyCollection();
        private bool hidden;
        private bool selected;
        private Color drawColor = Color.Black;
        private int drawWidth = 1;
        private DashStyle dashStyle = DashStyle.Solid;

        /// <summary>Free value of the caller (the program keeps OIDs here).</summary>
        public object Tag { get; set; }

        /// <summary>Text shown as tool tip while the mouse rests on the item (AddFlow.ShowTooltips).</summary>
        public string Tooltip { get; set; }

        /// <summary>Named values of the caller: <c>Properties("Key").Value</c>.</summary>
        public ItemPropertyCollection Properties { get { return properties; } }

        /// <summary>Whether clicks can point at and select the item.</summary>
        public bool Selectable { get; set; } = true;

        public bool Hidden
        {
            get { return hidden; }
            set { hidden = value; Changed(); }
        }

        public bool Selected
        {
            get { return selected; }
            set
            {
                if (owner != null) owner.SetSelected(this, value);
                else selected = value;
            }
        }

        internal void SetSelectedFlag(bool value) { selected = value; }

        public Color DrawColor
        {
            get { return drawColor; }
            set { drawColor = value; Changed(); }
        }

        public int DrawWidth
        {
            get { return drawWidth; }
            set { drawWidth = value; Changed(); }
        }

        public DashStyle DashStyle
        {
            get { return dashStyle; }
            set { dashStyle = value; Changed(); }
        }

        /// <summary>Place in the drawing order: 0 is drawn first, Items.Count - 1 last (on top).</summary>
        public int ZOrder
        {
            get { return owner == null ? -1 : owner.Items.IndexOf(this); }
            set { if (owner != null) owner.items.MoveTo(this, value); }
        }

        internal void Changed()
        {
            if (owner != null) owner.ContentChanged();
        }

        internal Pen CreatePen()
        {
            var pen = new Pen(drawColor, drawWidth < 1 ? 1 : drawWidth);
            pen.DashStyle = dashStyle;
            return pen;
        }

        internal void CopyItemProperties(Item from)
        {
            drawColor = from.drawColor;
            drawWidth = from.drawWidth;
            dashStyle = from.dashStyle;
            Selectable = from.Selectable;
            hidden = from.hidden;
        }

        /// <summary>Nodes that belong to a node: they move with it and go when it goes.</summary>
        public class ChildrenCollection : IEnumerable
        {
            internal readonly List<Node> list = new List<Node>();

            internal ChildrenCollection() { }

            /// <summary>Removes the children from the node and from the diagram.</summary>
            public void Clear()
            {
                foreach (Node child in list.ToArray())
                {
                    child.parent = null;
                    if (child.owner != null) child.owner.Nodes.Remove(child);
                }
                list.Clear();
            }

            public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }
        }
    }

    /// <summary>The named values of an item, created on first use.</summary>
    public class ItemPropertyCollection
    {
        private readonly Dictionary<string, ItemProperty> map = new Dictionary<string, ItemProperty>(System.StringComparer.OrdinalIgnoreCase);

        public ItemProperty this[string name]
        {
            get
            {
                ItemProperty p;
                if (!map.TryGetValue(name, out p))
                {
                    p = new ItemProperty();
                    map.Add(name, p);
                }
                return p;
            }
        }
    }

    /// <summary>One named value of an item.</summary>
    public class ItemProperty
    {
        internal ItemProperty() { }

        public object Value { get; set; }
    }
}
