// Part of the maker's framework (com.quavanex.catjsystem.catjsyxmlparser).
namespace com.quavanex.catjsystem.catjsyxmlparser
{
	/// <summary>Raised by a SAX handler or by the parser when a document cannot be read.</summary>
	public class ParserException : java.lang.Exception
	{
		public ParserException() { }
		public ParserException(string message) : base(message) { }
	}
}
