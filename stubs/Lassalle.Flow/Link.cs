// Stands in for Lassalle.Flow.Link (with its arrow heads and line) of the Lassalle.Flow diagram library
// (AddFlow for .NET): a line from one node to another.
namespace Lassalle.Flow
{
    /// <summary>A line from node Org to node Dst.</summary>
    public class Link : Item
    {
        private readonly Arrow arrowOrg;
        private readonly Arrow arrowDst;
        private readonly Line line;

        internal Link()
        {
            arrowOrg = new Arrow(this);
            arrowDst = new Arrow(this);
            line = new Line(this);
            arrowDst.Style = ArrowStyle.Arrow;
            AdjustOrg = true;
            AdjustDst = true;
        }

        internal Link(Node org, Node dst) : this()
        {
            Org = org;
            Dst = dst;
        }

        public Node Org { get; private set; }

        public Node Dst { get; private set; }

        /// <summary>Head at the start.</summary>
        public Arrow ArrowOrg { get { return arrowOrg; } }

        /// <summary>Head at the end.</summary>
        public Arrow ArrowDst { get { return arrowDst; } }

        public Line Line { get { return line; } }

        /// <summary>Whether the start is cut back to the outline of Org (else it starts at its centre).</summary>
        public bool AdjustOrg { get; set; }

        /// <summary>Whether the end is cut back to the outline of Dst (else it ends at its centre).</summary>
        public bool AdjustDst { get; set; }

        internal void CopyLinkProperties(Link from)
        {
            CopyItemProperties(from);
            arrowOrg.CopyFrom(from.arrowOrg);
            arrowDst.CopyFrom(from.arrowDst);
            line.Style = from.line.Style;
            AdjustOrg = from.AdjustOrg;
            AdjustDst = from.AdjustDst;
        }
    }

    /// <summary>Head at one end of a link.</summary>
    public class Arrow
    {
        private readonly Item item;
        private ArrowStyle style;
        private ArrowSize size = ArrowSize.Normal;
        private bool filled = true;

        internal Arrow(Item item) { this.item = item; }

        public ArrowStyle Style
        {
            get { return style; }
            set { style = value; item.Changed(); }
        }

        public ArrowSize Size
        {
            get { return size; }
            set { size = value; item.Changed(); }
        }

        public bool Filled
        {
            get { return filled; }
            set { filled = value; item.Changed(); }
        }

        internal void CopyFrom(Arrow from)
        {
            style = from.style;
            size = from.size;
            filled = from.filled;
        }
    }

    /// <summary>Course of a link.</summary>
    public class Line
    {
        private readonly Item item;
        private LineStyle style;

        internal Line(Item item) { this.item = item; }

        public LineStyle Style
        {
            get { return style; }
            set { style = value; item.Changed(); }
        }
    }
}
