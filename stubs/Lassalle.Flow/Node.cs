// Stands in for Lassalle.Flow.Node (with its Shape) of the Lassalle.Flow diagram library (AddFlow for .NET):
// a box on the diagram with outline, fill, text, picture, links and child nodes.
using System.Collections.Generic;
using System.Drawing;

namespace Lassalle.Flow
{
    /// <summary>A box of the diagram.</summary>
    public class Node : Item
    {
        private PointF location;
        private SizeF size;
        private Color fillColor = Color.White;
        private Color textColor = Color.Black;
        private Font font;
        private string text;
        private Alignment alignment = Alignment.CenterMIDDLE;
        private AutoSize autoSize;
        private int imageIndex = -1;
        private ImagePosition imagePosition = ImagePosition.CenteredOnText;
        private PointF imageLocation = PointF.Empty;
        private bool transparent;
        internal Node parent;
        internal readonly List<Link> inLinks = new List<Link>();
        internal readonly List<Link> outLinks = new List<Link>();
        private readonly ChildrenCollection children;
        private readonly Shape shape;

        internal Node()
        {
            children = new ChildrenCollection();
            shape = new Shape(this);
            XMoveable = true;
            YMoveable = true;
            RemoveChildren = true;
        }

        public Node(float left, float top, float width, float height) : this()
        {
            location = new PointF(left, top);
            size = new SizeF(width, height);
        }

        /// <summary>Top left corner, in diagram units.</summary>
        public PointF Location
        {
            get { return location; }
            set
            {
                float dx = value.X - location.X, dy = value.Y - location.Y;
                location = value;
                if (dx != 0 || dy != 0)
                {
                    foreach (Node child in children.list.ToArray())
                        child.Location = new PointF(child.location.X + dx, child.location.Y + dy);
                }
                Changed();
            }
        }

        public SizeF Size
        {
            get { return size; }
            set { size = value; Changed(); }
        }

        /// <summary>Location and size as one rectangle.</summary>
        public RectangleF Rect { get { return new RectangleF(location, size); } }

        public Shape Shape { get { return shape; } }

        public Color FillColor
        {
            get { return fillColor; }
            set { fillColor = value; Changed(); }
        }

        public Color TextColor
        {
            get { return textColor; }
            set { textColor = value; Changed(); }
        }

        /// <summary>Font of the text; without one of its own the node uses the control's font.</summary>
        public Font Font
        {
            get { return font ?? (owner != null ? owner.Font : System.Windows.Forms.Control.DefaultFont); }
            set { font = value; Changed(); }
        }

        public string Text
        {
            get { return text; }
            set { text = value; Changed(); }
        }

        public Alignment Alignment
        {
            get { return alignment; }
            set { alignment = value; Changed(); }
        }

        /// <summary>How picture and text fit the node: FitToContents stretches the picture over the node,
        /// msoAutoSizeTextToFit shrinks the text until it fits.</summary>
        public AutoSize AutoSize
        {
            get { return autoSize; }
            set { autoSize = value; Changed(); }
        }

        /// <summary>Index into AddFlow.Images; -1 shows no picture.</summary>
        public int ImageIndex
        {
            get { return imageIndex; }
            set { imageIndex = value; Changed(); }
        }

        /// <summary>Place of the picture; setting it drops an ImageLocation set before.</summary>
        public ImagePosition ImagePosition
        {
            get { return imagePosition; }
            set { imagePosition = value; imageLocation = PointF.Empty; Changed(); }
        }

        /// <summary>Offset of the picture from the node's corner; when set it wins over ImagePosition.</summary>
        public PointF ImageLocation
        {
            get { return imageLocation; }
            set { imageLocation = value; Changed(); }
        }

        /// <summary>A transparent node is not filled.</summary>
        public bool Transparent
        {
            get { return transparent; }
            set { transparent = value; Changed(); }
        }

        /// <summary>Free string of the caller.</summary>
        public string Url { get; set; }

        /// <summary>Whether the user may drag the node sideways / up and down (with AddFlow.CanMoveNode).</summary>
        public bool XMoveable { get; set; }

        public bool YMoveable { get; set; }

        /// <summary>In-place editing of the text; kept, the control offers no editor.</summary>
        public bool LabelEdit { get; set; }

        /// <summary>Whether removing the node also removes its children.</summary>
        public bool RemoveChildren { get; set; }

        /// <summary>The node this node belongs to (moves with it); Nothing for none.</summary>
        public Node Parent
        {
            get { return parent; }
            set
            {
                if (parent == value) return;
                if (parent != null) parent.Children.list.Remove(this);
                parent = value;
                if (value != null) value.Children.list.Add(this);
            }
        }

        public ChildrenCollection Children { get { return children; } }

        /// <summary>Links ending at this node.</summary>
        public LinkCollection InLinks { get { return new LinkCollection(this, inLinks, false); } }

        /// <summary>Links starting at this node; OutLinks.Add(dst) draws a new link.</summary>
        public LinkCollection OutLinks { get { return new LinkCollection(this, outLinks, true); } }

        /// <summary>All links of the node, in and out.</summary>
        public LinkCollection Links
        {
            get
            {
                var all = new List<Link>(inLinks);
                foreach (Link l in outLinks) if (!all.Contains(l)) all.Add(l);
                return new LinkCollection(this, all, true);
            }
        }

        /// <summary>Position in AddFlow.Nodes, -1 when the node is in no diagram.</summary>
        public int Index { get { return owner == null ? -1 : owner.Nodes.IndexOf(this); } }

        /// <summary>Whether some of the node lies in the visible part of the control.</summary>
        public bool IsInView
        {
            get { return owner != null && owner.ToDevice(Rect).IntersectsWith(owner.ClientRectangle); }
        }

        internal void CopyNodeProperties(Node from)
        {
            CopyItemProperties(from);
            fillColor = from.fillColor;
            textColor = from.textColor;
            font = from.font;
            alignment = from.alignment;
            autoSize = from.autoSize;
            imagePosition = from.imagePosition;
            transparent = from.transparent;
            shape.Style = from.shape.Style;
            shape.Orientation = from.shape.Orientation;
            XMoveable = from.XMoveable;
            YMoveable = from.YMoveable;
            LabelEdit = from.LabelEdit;
            RemoveChildren = from.RemoveChildren;
        }
    }

    /// <summary>Outline of a node.</summary>
    public class Shape
    {
        private readonly Item item;
        private ShapeStyle style = ShapeStyle.Rectangle;
        private ShapeOrientation orientation;

        internal Shape(Item item) { this.item = item; }

        public ShapeStyle Style
        {
            get { return style; }
            set { style = value; item.Changed(); }
        }

        /// <summary>Turn of the shape; only the arrow shape has a direction to turn.</summary>
        public ShapeOrientation Orientation
        {
            get { return orientation; }
            set { orientation = value; item.Changed(); }
        }
    }
}
