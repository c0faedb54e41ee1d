// Part of the maker's framework (com.quavanex.catjsystem.catjsyxmlparser).
namespace com.quavanex.catjsystem.catjsyxmlparser
{
	/// <summary>SAX-style handler driven by <see cref="XmlParserStuff.extract"/>.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface ISaxParser
	{
		void startDocument();
		void endDocument();
		void startPrefixMapping(string prefix, string uri);
		void endPrefixMapping(string prefix);
		void startElement(string uri, string localName, string qName, ParserAttributes attributes);
		void endElement(string uri, string localName, string qName);
		void characters(char[] ch, int start, int length);
		/// <summary>Location of a schema to validate against, or null.</summary>
		string getSchemaLocation();
		bool isNamespaceAware();
	}
}
