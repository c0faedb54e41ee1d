// Stands in for the Java library the converted code was built against: the org.w3c.dom types that
// 026's MainUtils.Serializer reads (node kinds, names, values, children, attributes). Nothing in the
// program builds a DOM, so these are the abstract types only.
namespace org.w3c.dom
{
	public abstract class Node
	{
		public const short ELEMENT_NODE = 1, TEXT_NODE = 3, CDATA_SECTION_NODE = 4, ENTITY_REFERENCE_NODE = 5,
			PROCESSING_INSTRUCTION_NODE = 7, DOCUMENT_NODE = 9, DOCUMENT_TYPE_NODE = 10;
		public abstract short getNodeType();
		public abstract string getNodeName();
		public abstract string getNodeValue();
		public abstract Node getFirstChild();
		public abstract Node getNextSibling();
		public abstract NamedNodeMap getAttributes();
	}
	public abstract class Element : Node { }
	public abstract class Attr : Node { }
	public abstract class Document : Node
	{
		public abstract Element getDocumentElement();
	}
	public abstract class DocumentType : Node
	{
		public abstract string getName();
		public abstract string getPublicId();
		public abstract string getSystemId();
		public abstract string getInternalSubset();
	}
	public abstract class NamedNodeMap
	{
		public abstract int getLength();
		public abstract Node item(int index);
	}
}
