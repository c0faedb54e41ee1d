// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica), used by
// (026 JavaFactory, 038 Replica2EncoderDecoder, 021 ClrConverter).
using java.io;

namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>
	/// A replica: an XML data set (and, when read from an .xsd file, its schema) kept as a node
	/// tree, built by <see cref="ReplicaParser"/> and written back by <see cref="marshall"/>.
	/// </summary>
	public partial class Replica : IReplica, binarystream.Streamable
	{
		private const string XSD = "http://www.w3.org/2001/XMLSchema";
		private const string XSI = "http://www.w3.org/2001/XMLSchema-instance";

		/// <summary>A node of the tree: an element (with attributes and children) or a text.</summary>
		public class Node
		{
			public string uri, localName, qName, text;
			public ParserAttributesList attributes = new ParserAttributesList();
			public java.util.ArrayList children = new java.util.ArrayList();
			public bool isText() => text != null;
		}

		/// <summary>Attributes as (qName, value) pairs, namespace declarations included.</summary>
		public class ParserAttributesList : java.util.ArrayList
		{
		}

		private readonly java.util.ArrayList _nodes = new java.util.ArrayList();

		public Replica()
		{
		}

		/// <summary>Top-level nodes, in document order.</summary>
		public virtual java.util.List getNodes() => _nodes;

		private Node getRootElement()
		{
			Node root = null;
			for (int i = 0; i < _nodes.size(); i++)
			{
				Node n = (Node)_nodes.get(i);
				if (n.isText()) continue;
				if (root != null) return null;
				root = n;
			}
			return root;
		}

		private bool isSchema()
		{
			Node root = getRootElement();
			return root != null && XSD.Equals(root.uri) && "schema".Equals(root.localName);
		}

		/// <summary>
		/// The replica name: for a schema, the last part of its target namespace
		/// ("urn:com:quavanex:plmdataset:Parts" gives "Parts") or else its first element name;
		/// for data, the local name of the root element.
		/// </summary>
		public virtual string getName()
		{
			if (_modelName != null) return _modelName;
			Node root = getRootElement();
			if (root == null) return null;
			if (!isSchema()) return root.localName;
			string tns = attribute(root, "targetNamespace");
			if (tns != null && tns.LastIndexOf(':') >= 0) return tns.Substring(tns.LastIndexOf(':') + 1);
			for (int i = 0; i < root.children.size(); i++)
			{
				Node c = (Node)root.children.get(i);
				if (!c.isText() && "element".Equals(c.localName)) return attribute(c, "name");
			}
			return null;
		}

		/// <summary>True when the replica holds data (not just a schema) to be viewed at run time.</summary>
		public virtual bool isRuntimeViewDefined()
		{
			return getRootElement() != null && !isSchema();
		}

		private static string attribute(Node n, string qName)
		{
			for (int i = 0; i < n.attributes.size(); i++)
			{
				string[] a = (string[])n.attributes.get(i);
				if (a[0] == qName) return a[1];
			}
			return null;
		}

		/// <summary>
		/// Writes the replica as XML: its model when it has one (see Replica.Model.cs), else its node tree. bFirstline writes the XML declaration first. Without
		/// emitProlog, a root element that only carries the schema location (the wrapper a decoder
		/// adds) is left out and its content is written. bSchema is accepted for the callers that
		/// marshall replicas without a run-time view; the tree is written as held.
		/// </summary>
		public virtual void marshall(Writer iWriter, bool bSchema, bool bFirstline, bool emitProlog, NamespaceRegistry registry)
		{
			if (bFirstline)
				iWriter.write("<?xml version=\"1.0\" encoding=\"UTF-8\"?>");
			if (hasModel())
			{
				marshallModel(iWriter);
				iWriter.flush();
				return;
			}
			Node root = getRootElement();
			java.util.List nodes = _nodes;
			if (!emitProlog && root != null && attributeByLocal(root, "schemaLocation") != null)
				nodes = root.children;
			for (int i = 0; i < nodes.size(); i++)
				write(iWriter, (Node)nodes.get(i));
			iWriter.flush();
		}

		public virtual void marshall(Writer iWriter, bool bSchema, bool bFirstline)
		{
			marshall(iWriter, bSchema, bFirstline, true, new NamespaceRegistry());
		}

		private static string attributeByLocal(Node n, string local)
		{
			for (int i = 0; i < n.attributes.size(); i++)
			{
				string[] a = (string[])n.attributes.get(i);
				if (a[0] == local || a[0].EndsWith(":" + local)) return a[1];
			}
			return null;
		}

		private static void write(Writer w, Node n)
		{
			if (n.isText())
			{
				w.write(catjsyxmlparser.Util.encodeValue(n.text));
				return;
			}
			w.write("<" + n.qName);
			for (int i = 0; i < n.attributes.size(); i++)
			{
				string[] a = (string[])n.attributes.get(i);
				w.write(" " + a[0] + "=\"" + catjsyxmlparser.Util.encodeAttributeValue(a[1]) + "\"");
			}
			if (n.children.size() == 0)
			{
				w.write("/>");
				return;
			}
			w.write(">");
			for (int i = 0; i < n.children.size(); i++)
				write(w, (Node)n.children.get(i));
			w.write("</" + n.qName + ">");
		}

		/// <summary>Reads a replica (data or .xsd schema) from a file; null when it cannot be read.</summary>
		public static Replica readFromXmlFile(string path)
		{
			try
			{
				ReplicaParser parser = new ReplicaParser();
				Reader reader = new InputStreamReader(new FileInputStream(path), "UTF8");
				try
				{
					catjsyxmlparser.XmlParserStuff.extract(parser, reader, false, true);
				}
				finally
				{
					reader.close();
				}
				return parser.getReplica();
			}
			catch (System.Exception)
			{
				return null;
			}
		}

		/// <summary>On the binary streams a replica travels as the XML that marshall writes, read back as ReplicaParser reads it.</summary>
		public virtual void writeObject(binarystream.ObjectOutputStream oStream)
		{
			oStream.writeString(ToString());
		}

		public virtual void readObject(binarystream.ObjectInputStream iStream)
		{
			ReplicaParser parser = new ReplicaParser();
			catjsyxmlparser.XmlParserStuff.extract(parser, new StringReader(iStream.readString()), false, true);
			_nodes.addAll(parser.getReplica().getNodes());
			readModel();
		}

		public override string ToString()
		{
			StringWriter sw = new StringWriter();
			marshall(sw, false, false);
			return sw.ToString();
		}
	}
}
