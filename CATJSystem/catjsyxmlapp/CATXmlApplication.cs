// Part of the maker's framework (com.quavanex.catjsystem.catjsyxmlapp), used by 016 024 028.
namespace com.quavanex.catjsystem.catjsyxmlapp
{
	/// <summary>
	/// Reads an XML document into a tree of nodes of one class, each made through its
	/// constructor taking the parent node (null for the root).
	/// </summary>
	public class CATXmlApplication
	{
		private readonly System.Reflection.ConstructorInfo _nodeConstructor;

		public CATXmlApplication(java.lang.Class nodeClass)
		{
			_nodeConstructor = java.lang.Class.ToType(nodeClass).GetConstructor(new System.Type[] { typeof(ICATXml) });
		}

		/// <summary>The root node of the document, or null when the stream holds no element.</summary>
		public virtual ICATXml readXmlStream(java.io.Reader reader)
		{
			System.Xml.XmlReaderSettings settings = new System.Xml.XmlReaderSettings();
			settings.DtdProcessing = System.Xml.DtdProcessing.Ignore;
			System.Xml.XmlReader xml = System.Xml.XmlReader.Create(new ReaderTextReader(reader), settings);
			java.util.Stack open = new java.util.Stack();
			ICATXml root = null;
			while (xml.Read())
			{
				switch (xml.NodeType)
				{
					case System.Xml.XmlNodeType.Element:
						ICATXml parent = open.isEmpty() ? null : (ICATXml)open.peek();
						ICATXml node = createNode(parent);
						node.setTag(xml.Name);
						bool empty = xml.IsEmptyElement;
						for (bool more = xml.MoveToFirstAttribute(); more; more = xml.MoveToNextAttribute())
							node.addAttribute(xml.Name, xml.Value);
						node.endAttributes();
						if (parent != null) parent.addChild(node); else root = node;
						if (!empty) open.push(node);
						break;
					case System.Xml.XmlNodeType.Text:
					case System.Xml.XmlNodeType.CDATA:
					case System.Xml.XmlNodeType.SignificantWhitespace:
						if (!open.isEmpty()) ((ICATXml)open.peek()).addContent(xml.Value);
						break;
					case System.Xml.XmlNodeType.EndElement:
						open.pop();
						break;
				}
			}
			return root;
		}

		protected virtual ICATXml createNode(ICATXml parent)
		{
			try
			{
				return (ICATXml)_nodeConstructor.Invoke(new object[] { parent });
			}
			catch (System.Reflection.TargetInvocationException e)
			{
				throw e.InnerException;
			}
		}

		/// <summary>A .NET TextReader over a java.io.Reader.</summary>
		internal class ReaderTextReader : System.IO.TextReader
		{
			private readonly java.io.Reader _reader;
			private int _next = -2;
			internal ReaderTextReader(java.io.Reader reader) { _reader = reader; }
			public override int Peek() { if (_next == -2) _next = _reader.read(); return _next; }
			public override int Read() { int c = Peek(); _next = -2; return c; }
		}
	}
}
