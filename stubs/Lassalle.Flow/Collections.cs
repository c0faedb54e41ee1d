// Stands in for the collections of the Lassalle.Flow diagram library (AddFlow for .NET): the nodes and items
// of a diagram, the links of a node, and the pictures nodes show.
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace Lassalle.Flow
{
    /// <summary>The nodes of a diagram (AddFlow.Nodes).</summary>
    public class NodeCollection : IEnumerable
    {
        private readonly AddFlow owner;
        internal readonly List<Node> list = new List<Node>();

        internal NodeCollection(AddFlow owner) { this.owner = owner; }

        public int Count { get { return list.Count; } }

        public Node this[int index] { get { return list[index]; } }

        /// <summary>Adds a node at (left, top) of the given size, with the control's DefNodeProp.</summary>
        public Node Add(float left, float top, float width, float height)
        {
            var node = new Node(left, top, width, height);
            node.CopyNodeProperties(owner.DefNodeProp);
            return Add(node);
        }

        /// <summary>Adds a node made by the caller.</summary>
        public Node Add(Node node)
        {
            if (node.owner == owner) return node;
            if (node.owner != null) node.owner.Nodes.Remove(node);
            node.owner = owner;
            list.Add(node);
            owner.items.Add(node);
            foreach (Link link in node.inLinks) if (link.owner == null && link.Org.owner == owner) owner.AddLink(link);
            foreach (Link link in node.outLinks) if (link.owner == null && link.Dst.owner == owner) owner.AddLink(link);
            if (node.Selected) owner.SetSelected(node, true);
            owner.ContentChanged();
            return node;
        }

        /// <summary>Removes the node, its links and (with RemoveChildren) its children.</summary>
        public void Remove(Node node)
        {
            if (node == null || node.owner != owner) return;
            foreach (Link link in node.inLinks.ToArray()) owner.RemoveLink(link);
            foreach (Link link in node.outLinks.ToArray()) owner.RemoveLink(link);
            foreach (Node child in node.Children.list.ToArray())
            {
                if (node.RemoveChildren) Remove(child);
                else child.Parent = null;
            }
            node.Parent = null;
            owner.SetSelected(node, false);
            list.Remove(node);
            owner.items.Remove(node);
            node.owner = null;
            owner.ContentChanged();
        }

        /// <summary>Removes every node and link.</summary>
        public void Clear()
        {
            foreach (Node node in list.ToArray()) Remove(node);
        }

        internal int IndexOf(Node node) { return list.IndexOf(node); }

        public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }
    }

    /// <summary>Links of one node (Node.InLinks, Node.OutLinks, Node.Links).</summary>
    public class LinkCollection : IEnumerable
    {
        private readonly Node node;
        private readonly List<Link> list;
        private readonly bool outgoing;

        internal LinkCollection(Node node, List<Link> list, bool outgoing)
        {
            this.node = node;
            this.list = list;
            this.outgoing = outgoing;
        }

        /// <summary>Draws a new link between this node and the other one (from this node for OutLinks),
        /// with the control's DefLinkProp.</summary>
        public Link Add(Node other)
        {
            Link link = outgoing ? new Link(node, other) : new Link(other, node);
            AddFlow owner = node.owner ?? other.owner;
            if (owner != null) link.CopyLinkProperties(owner.DefLinkProp);
            link.Org.outLinks.Add(link);
            link.Dst.inLinks.Add(link);
            if (owner != null && link.Org.owner == owner && link.Dst.owner == owner) owner.AddLink(link);
            return link;
        }

        /// <summary>Removes these links from their nodes and from the diagram.</summary>
        public void Clear()
        {
            foreach (Link link in list.ToArray())
            {
                if (link.owner != null) link.owner.RemoveLink(link);
                else AddFlow.Detach(link);
            }
        }

        public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }
    }

    /// <summary>Nodes and links of a diagram in drawing order (AddFlow.Items), or a set of them (SelectedItems).</summary>
    public class ItemCollection : IEnumerable
    {
        internal readonly List<Item> list;

        internal ItemCollection(List<Item> list) { this.list = list; }

        public int Count { get { return list.Count; } }

        public Item this[int index] { get { return list[index]; } }

        public bool Contains(Item item) { return list.Contains(item); }

        internal int IndexOf(Item item) { return list.IndexOf(item); }

        public IEnumerator GetEnumerator() { return list.ToArray().GetEnumerator(); }

        internal void Add(Item item) { list.Add(item); }

        internal void Remove(Item item) { list.Remove(item); }

        internal void MoveTo(Item item, int index)
        {
            if (!list.Remove(item)) return;
            if (index < 0) index = 0;
            if (index > list.Count) index = list.Count;
            list.Insert(index, item);
            if (item.owner != null) item.owner.ContentChanged();
        }
    }

    /// <summary>Pictures that nodes show by Node.ImageIndex (AddFlow.Images).</summary>
    public class ImageCollection
    {
        private readonly AddFlow owner;
        private readonly List<Image> images = new List<Image>();
        private readonly List<string> keys = new List<string>();

        internal ImageCollection(AddFlow owner) { this.owner = owner; }

        internal int Count { get { return images.Count; } }

        internal Image this[int index] { get { return images[index]; } }

        public int Add(Image image)
        {
            images.Add(image);
            keys.Add(null);
            owner.ContentChanged();
            return images.Count - 1;
        }

        /// <summary>Loads the picture from the file; the file name is its key for IndexOf.</summary>
        public int Add(string fileName)
        {
            // read through System.IO (Mono's MONO_IOMAP maps the program's backslash paths there, not in GDI+)
            int index = Add(Image.FromStream(new System.IO.MemoryStream(System.IO.File.ReadAllBytes(fileName))));
            keys[index] = fileName;
            return index;
        }

        /// <summary>Index of the picture loaded from this file, -1 if none.</summary>
        public int IndexOf(string fileName)
        {
            return keys.FindIndex(k => k != null && string.Equals(k, fileName, System.StringComparison.OrdinalIgnoreCase));
        }
    }
}
