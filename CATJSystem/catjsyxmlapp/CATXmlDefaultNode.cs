// Part of the maker's framework (com.quavanex.catjsystem.catjsyxmlapp), used by 007 016 017 024 028.
namespace com.quavanex.catjsystem.catjsyxmlapp
{
	/// <summary>
	/// An XML element: tag, attributes in document order, text content (null when it has none)
	/// and child elements in order.
	/// </summary>
	public class CATXmlDefaultNode : ICATXml
	{
		private string _tag;
		private readonly java.util.Vector _attributeNames = new java.util.Vector();
		private readonly java.util.Hashtable _attributes = new java.util.Hashtable();
		private java.lang.StringBuffer _content;
		private readonly java.util.Vector _children = new java.util.Vector();
		private readonly ICATXml _parent;

		/// <summary>A node made while parsing; the parent (null for the root) adds it as its child.</summary>
		public CATXmlDefaultNode(ICATXml parent)
		{
			_parent = parent;
		}

		public CATXmlDefaultNode(string tag)
		{
			_tag = tag;
		}

		public virtual ICATXml getParent() { return _parent; }
		public virtual string getTag() { return _tag; }
		public virtual void setTag(string tag) { _tag = tag; }
		public virtual bool tagIs(string tag) { return tag != null && tag.Equals(_tag); }

		public virtual void addAttribute(string name, string value)
		{
			if (!_attributeNames.contains(name)) _attributeNames.addElement(name);
			_attributes.put(name, value);
		}

		/// <summary>Called once all attributes of the element are set.</summary>
		public virtual void endAttributes()
		{
		}

		public virtual java.util.Enumeration getAttributeNames() { return _attributeNames.elements(); }
		public virtual string getAttributeValue(string name) { return (string)_attributes.get(name); }

		public virtual void addContent(string text)
		{
			if (_content == null) _content = new java.lang.StringBuffer();
			_content.append(text);
		}

		public virtual string getContent() { return _content == null ? null : _content.ToString(); }

		public virtual void addChild(ICATXml child) { _children.addElement(child); }
		public virtual java.util.Enumeration getChildren() { return _children.elements(); }

		[com.ms.vjsharp.cor.JavaFlags(4227077)]
		public virtual object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
	}
}
