// Part of the maker's framework (com.quavanex.catjsystem), used by 007 017 028 033.
namespace com.quavanex.catjsystem
{
	/// <summary>
	/// An XML element to read and write small documents: attributes by name with a default,
	/// child nodes, and output as indented text.
	/// </summary>
	public class CATXMLNode : catjsyxmlapp.CATXmlDefaultNode
	{
		private static readonly catjsyxmlapp.CATXmlApplication _application = new catjsyxmlapp.CATXmlApplication(java.lang.Class.FromType(typeof(CATXMLNode)));

		public CATXMLNode(catjsyxmlapp.ICATXml parent) : base(parent)
		{
		}

		public CATXMLNode(string tag) : base(tag)
		{
		}

		/// <summary>The root of the document read from the reader.</summary>
		public static CATXMLNode createNode(java.io.Reader reader)
		{
			return (CATXMLNode)_application.readXmlStream(reader);
		}

		/// <summary>The root of the document in the file, or null when it cannot be read.</summary>
		public static CATXMLNode createNode(java.io.File file)
		{
			try
			{
				java.io.Reader reader = new java.io.FileReader(file);
				try { return createNode(reader); } finally { reader.close(); }
			}
			catch (System.Exception)
			{
				return null;
			}
		}

		/// <summary>Tags are written with XmlConvert.EncodeName (a tag may hold spaces), so they are read back decoded.</summary>
		public override void setTag(string tag)
		{
			base.setTag(System.Xml.XmlConvert.DecodeName(tag));
		}

		public override void addAttribute(string name, string value)
		{
			base.addAttribute(System.Xml.XmlConvert.DecodeName(name), value);
		}

		public virtual string getAttr(string name, string defaultValue)
		{
			string value = getAttributeValue(name);
			return value != null ? value : defaultValue;
		}

		public virtual void setAttr(string name, string value)
		{
			addAttribute(name, value);
		}

		public virtual void addNode(CATXMLNode node)
		{
			addChild(node);
		}

		/// <summary>Writes the element and its children, each level indented once more by indent.</summary>
		public virtual void streamNode(java.io.Writer writer, string indent)
		{
			streamNode(writer, indent, "");
		}

		private void streamNode(java.io.Writer writer, string indent, string margin)
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			sb.Append(margin).Append('<').Append(System.Xml.XmlConvert.EncodeName(getTag()));
			for (java.util.Enumeration e = getAttributeNames(); e.hasMoreElements(); )
			{
				string name = (string)e.nextElement();
				sb.Append(' ').Append(System.Xml.XmlConvert.EncodeName(name)).Append("=\"").Append(escape(getAttributeValue(name))).Append('"');
			}
			java.util.Enumeration children = getChildren();
			string content = getContent();
			if (!children.hasMoreElements() && content == null)
			{
				writer.write(sb.Append("/>\n").ToString());
				return;
			}
			sb.Append('>');
			if (content != null) sb.Append(escape(content));
			if (children.hasMoreElements())
			{
				writer.write(sb.Append('\n').ToString());
				while (children.hasMoreElements()) ((CATXMLNode)children.nextElement()).streamNode(writer, indent, margin + indent);
				sb = new System.Text.StringBuilder(margin);
			}
			writer.write(sb.Append("</").Append(System.Xml.XmlConvert.EncodeName(getTag())).Append(">\n").ToString());
		}

		private static string escape(string s)
		{
			return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("\"", "&quot;");
		}
	}
}
