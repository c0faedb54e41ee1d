// Part of the maker's framework (com.quavanex.catjsystem.catjsyxmlparser).
namespace com.quavanex.catjsystem.catjsyxmlparser
{
	/// <summary>The attributes of one element, in document order.</summary>
	public class ParserAttributes
	{
		private readonly System.Collections.Generic.List<string[]> _attributes = new System.Collections.Generic.List<string[]>();

		public ParserAttributes()
		{
		}

		public virtual void addAttribute(string uri, string localName, string qName, string type, string value)
		{
			_attributes.Add(new string[] { uri, localName, qName, type, value });
		}

		public virtual int getLength() => _attributes.Count;
		public virtual string getURI(int index) => _attributes[index][0];
		public virtual string getLocalName(int index) => _attributes[index][1];
		public virtual string getQName(int index) => _attributes[index][2];
		public virtual string getType(int index) => _attributes[index][3];
		public virtual string getValue(int index) => _attributes[index][4];

		/// <summary>Value of the attribute with this qualified name, or null.</summary>
		public virtual string getValue(string qName)
		{
			foreach (string[] a in _attributes)
				if (a[2] == qName) return a[4];
			return null;
		}

		/// <summary>Value of the attribute with this namespace and local name, or null.</summary>
		public virtual string getValue(string uri, string localName)
		{
			foreach (string[] a in _attributes)
				if (a[0] == uri && a[1] == localName) return a[4];
			return null;
		}
	}
}
