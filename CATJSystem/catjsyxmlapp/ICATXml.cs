// Part of the maker's framework (com.quavanex.catjsystem.catjsyxmlapp), used by 016 024 028.
namespace com.quavanex.catjsystem.catjsyxmlapp
{
	/// <summary>A node of an XML tree as CATXmlApplication builds it.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface ICATXml
	{
		string getTag();
		void setTag(string tag);
		void addAttribute(string name, string value);
		void endAttributes();
		void addContent(string text);
		void addChild(ICATXml child);
	}
}
