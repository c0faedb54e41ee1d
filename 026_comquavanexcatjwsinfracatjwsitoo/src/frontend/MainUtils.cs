/*
 * Utility code for the frontend. It maps dotted type names to and from QNames, derives Java
 * package names from XSD namespaces, writes files, and hands out sequential ids. It also prints
 * DOM trees as indented XML through the nested Serializer. MainUtils keeps one piece of shared
 * state: the static id counter behind generateId, which every Base constructor advances.
 * Serializer holds only a writer and the current nesting depth, so use one instance per output
 * tree.
 */
namespace com.quavanex.catjwsinfra.catjwsitools.frontend
{
	using global::java.io;
	using global::java.lang;
	using global::java.net;
	using com.ms.vjsharp.lang;
	using global::java.util;
	using com.quavanex.catjsystem;
	using javax.xml.@namespace;
	using org.w3c.dom;
	
	public class MainUtils
	{
		/// <summary>
		/// Shared by all callers; it starts at 0 and grows by one for each generateId call.
		/// </summary>
		private static int _idSeq;
		/// <summary>
		/// Throws IllegalStateException when the condition is false; it carries no message.
		/// </summary>
		public static void assert_(bool condition)
		{
			if (!condition)
			{
				throw new IllegalStateException();
			}
		}
		/// <summary>
		/// A null file is ignored. Otherwise the parent directories are created first, so the
		/// FileWriter does not fail on a missing folder.
		/// </summary>
		public static void writeFile(File file, string contents)
		{
			if (file != null)
			{
				string parent = file.getParent();
				if (parent != null)
				{
					File dir = new File(parent);
					dir.mkdirs();
				}
				FileWriter fw = new FileWriter(file);
				fw.write(contents, 0, StringImpl.length(contents));
				fw.close();
			}
		}
		/// <summary>
		/// Splits at the last dot: "a.b.C" gives namespace "a.b" and local part "C". A name with no
		/// dot becomes a QName with only a local part.
		/// </summary>
		public static QName typeNameToQName(string typeName)
		{
			int lastDotIndex = StringImpl.lastIndexOf(typeName, '.');
			return lastDotIndex == - 1 ? new QName(typeName) : new QName(StringImpl.substring(typeName, 0, lastDotIndex), StringImpl.substring(typeName, lastDotIndex + 1));
		}
		/// <summary>
		/// Reverses typeNameToQName: an empty namespace yields just the local part, otherwise
		/// "namespace.local".
		/// </summary>
		public static string QNametoTypeName(QName qname)
		{
			string packageName = qname.getNamespaceURI();
			return StringImpl.length(packageName) <= 0 ? qname.getLocalPart() : new StringBuffer().append(packageName).append(".").append(qname.getLocalPart()).ToString();
		}
		public static string getLocalName(string typeName)
		{
			return typeNameToQName(typeName).getLocalPart();
		}
		public static string getPackageName(string typeName)
		{
			return typeNameToQName(typeName).getNamespaceURI();
		}
		/// <summary>
		/// Post-increment, so the first id returned is 0 and later calls return 1, 2, and so on.
		/// </summary>
		public static int generateId()
		{
			return _idSeq++;
		}
		/// <summary>
		/// An empty string is rejected. The first character must be a valid Java identifier start
		/// and every later character a valid identifier part.
		/// </summary>
		public static bool isJavaIdentifier(string name)
		{
			if (StringImpl.length(name) > 0)
			{
				if (Character.isJavaIdentifierStart(StringImpl.charAt(name, 0)))
				{
					for (int i = 1; i < StringImpl.length(name); ++i)
					{
						if (!Character.isJavaIdentifierPart(StringImpl.charAt(name, i)))
						{
							return false;
						}
					}
					return true;
				}
				else
				{
					return false;
				}
			}
			else
			{
				return false;
			}
		}
		/// <summary>
		/// Builds "package.LocalPart" from the namespace. For example "urn:Foo:bar-baz:Qux" gives
		/// tokens foo, bar-baz and qux; bar-baz is not an identifier and is dropped, so local part
		/// T yields "foo.qux.T".
		/// </summary>
		public static string xsdToJava(QName qname)
		{
			string packageName = qname.getNamespaceURI();
			string packageNameStr = null;
			// The loops test size <= 5 before each add, so at most six package segments are kept.
			const int maxPackageLength = 5;
			List packageNames = new ArrayList();
			if (StringImpl.startsWith(packageName, "urn:"))
			{
				StringTokenizer st = new StringTokenizer(StringImpl.substring(packageName, StringImpl.length("urn:")), ":");
				while (st.hasMoreTokens() && packageNames.size() <= maxPackageLength)
				{
					string simpleName = StringImpl.toLowerCase(st.nextToken());
					if (isJavaIdentifier(simpleName))
					{
						packageNames.add(simpleName);
					}
				}
			}
			else
			{
				try
				{
					// A namespace with host a.b and path /c/d.xsd yields host segments a and b,
					// then path segments c, d and xsd split on '/' and '.'.
					URL url = new URL(packageName);
					StringTokenizer hostTokens = new StringTokenizer(url.getHost(), ".");
					while (hostTokens.hasMoreTokens() && packageNames.size() <= maxPackageLength)
					{
						string simpleName = StringImpl.toLowerCase(hostTokens.nextToken());
						if (isJavaIdentifier(simpleName))
						{
							packageNames.add(simpleName);
						}
					}
					StringTokenizer fileTokens = new StringTokenizer(url.getFile(), "/.");
					while (fileTokens.hasMoreTokens() && packageNames.size() <= maxPackageLength)
					{
						string simpleName = StringImpl.toLowerCase(fileTokens.nextToken());
						if (isJavaIdentifier(simpleName))
						{
							packageNames.add(simpleName);
						}
					}
				}
				catch (MalformedURLException ex)
				{
					// A namespace that is neither a "urn:" form nor a parsable URL is reported as
					// a FrontendException.
					throw new FrontendException("WSDLFrontend error: invalid URL " + packageName);
				}
			}
			StringBuffer packageBuffer = new StringBuffer();
			int size_ = packageNames.size();
			for (int i = 0; i < size_; ++i)
			{
				if (i > 0)
				{
					packageBuffer.append(".");
				}
				packageBuffer.append(((string) packageNames.get(i)));
			}
			packageNameStr = packageBuffer.ToString();
			return packageNameStr + "." + qname.getLocalPart();
		}
		/// <summary>
		/// Captures the full stack trace as a string instead of printing it to a stream.
		/// </summary>
		public static string printStackTrace(Throwable t)
		{
			StringWriter sw = new StringWriter();
			t.printStackTrace(new PrintWriter(sw));
			return sw.getBuffer().ToString();
		}
		public static void addAll(Collection destination, Collection source)
		{
			// Adds each element of source to destination in iteration order; the loop body is
			// empty because the add happens in the update clause.
			for (Iterator iter = source.iterator(); iter.hasNext(); destination.add(iter.next()))
			{
				;
			}
		}
		/// <summary>
		/// Creates a fresh Serializer for each call, so the depth always starts at zero.
		/// </summary>
		public static void write(PrintWriter writer, Node node)
		{
			new MainUtils.Serializer(writer).write(node);
		}
		/// <summary>
		/// Uses StringTokenizer, so each character of delimiter is a separator, and empty tokens
		/// between adjacent separators are not returned.
		/// </summary>
		public static List split(string toSplit, string delimiter)
		{
			StringTokenizer tokenizer = new StringTokenizer(toSplit, delimiter);
			List tokens = new ArrayList();
			while (tokenizer.hasMoreTokens())
			{
				tokens.add(tokenizer.nextToken());
			}
			return tokens;
		}
		public static readonly CATTrace trace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(MainUtils));
		public static readonly CATTrace intTrace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(MainUtils).FullName + ".internal");
		public MainUtils()
		{
		}
		
		#region Inner Types
		
		[com.ms.vjsharp.cor.InnerAttribute]
		public class Serializer
		{
			private PrintWriter _writer;
			private int _depth;
			public Serializer(PrintWriter writer)
			{
				_writer = writer;
			}
			/// <summary>
			/// Returns true when the node started on its own new line (element, doctype, processing
			/// instruction). The parent then puts its closing tag on a new indented line. Text,
			/// CDATA and entity references return false so the closing tag stays inline. Null and
			/// unhandled node types print nothing.
			/// </summary>
			public virtual bool write(Node node)
			{
				MainUtils.Serializer enclosingInstance = this;
				if (node == null)
				{
					return false;
				}
				switch (node.getNodeType())
				{
					
					case Node.DOCUMENT_NODE: 
						// Only the document element is written after the declaration; other
						// children of the document, such as comments, are not visited.
						_writer.print("<?xml version=\"1.0\" encoding=\"UTF-8\" ?>");
						Document document = (Document) node;
						write(document.getDocumentElement());
						return false;
					
					case Node.DOCUMENT_TYPE_NODE: 
						DocumentType doctype = (DocumentType) node;
						_writer.println();
						_writer.print("<!DOCTYPE ");
						_writer.print(doctype.getName());
						string publicId = doctype.getPublicId();
						string systemId = doctype.getSystemId();
						// With a public id both ids are printed after PUBLIC; otherwise only the
						// system id follows SYSTEM.
						if (publicId != null)
						{
							_writer.print(" PUBLIC '");
							_writer.print(publicId);
							_writer.print("' '");
							_writer.print(systemId);
							_writer.print('\'');
						}
						else
						{
							_writer.print(" SYSTEM '");
							_writer.print(systemId);
							_writer.print('\'');
						}
						string internalSubset = doctype.getInternalSubset();
						if (internalSubset != null)
						{
							_writer.println(" [");
							_writer.print(internalSubset);
							_writer.print(']');
						}
						_writer.println('>');
						return true;
					
					case Node.ELEMENT_NODE: 
						_writer.println();
						enclosingInstance.indent();
						_writer.print('<');
						_writer.print(node.getNodeName());
						// Attributes are printed in name order, so output does not depend on the
						// DOM map order.
						Attr[] attrs = enclosingInstance.sortAttributes(node.getAttributes());
						for (int i = 0; i < attrs.Length; i++)
						{
							Attr attr = attrs[i];
							_writer.print(' ');
							_writer.print(attr.getNodeName());
							_writer.print("=\"");
							enclosingInstance.normalizeAndPrint(attr.getNodeValue());
							_writer.print('"');
						}
						Node child = node.getFirstChild();
						// An element with no children is printed in self-closing form.
						if (child == null)
						{
							_writer.print("/>");
						}
						else
						{
							_writer.print('>');
							++_depth;
							// Set when any child returned true. For <a><b/>x</a>, child b sets it,
							// so </a> goes on its own line.
							bool onlyElements = false;
							for (; child != null; child = child.getNextSibling())
							{
								if (write(child))
								{
									onlyElements = true;
								}
							}
							--_depth;
							if (onlyElements)
							{
								_writer.println();
								enclosingInstance.indent();
							}
							_writer.print("</");
							_writer.print(node.getNodeName());
							_writer.print('>');
						}
						_writer.flush();
						return true;
					
					case Node.ENTITY_REFERENCE_NODE: 
						_writer.print('&');
						_writer.print(node.getNodeName());
						_writer.print(';');
						_writer.flush();
						return false;
					
					case Node.CDATA_SECTION_NODE: 
						_writer.print("<![CDATA[");
						_writer.print(node.getNodeValue());
						_writer.print("]]>");
						_writer.flush();
						return false;
					
					case Node.TEXT_NODE: 
						string text = node.getNodeValue();
						if (text != null)
						{
							// Text made only of whitespace is skipped, which drops the indentation
							// whitespace of parsed input.
							bool allSpaces = true;
							for (int i = 0, len = StringImpl.length(text); i < len; ++i)
							{
								if (!Character.isWhitespace(StringImpl.charAt(text, i)))
								{
									allSpaces = false;
									break;
								}
							}
							if (!allSpaces)
							{
								enclosingInstance.normalizeAndPrint(text);
							}
							_writer.flush();
						}
						return false;
					
					case Node.PROCESSING_INSTRUCTION_NODE: 
						_writer.println();
						enclosingInstance.indent();
						_writer.print("<?");
						_writer.print(node.getNodeName());
						string data = node.getNodeValue();
						if (data != null && StringImpl.length(data) > 0)
						{
							_writer.print(' ');
							_writer.print(data);
						}
						_writer.println("?>");
						_writer.flush();
						return true;
					
				}
				return false;
			}
			/// <summary>
			/// Copies the map into an array, then orders it ascending by node name with a selection
			/// sort. A null map gives an empty array.
			/// </summary>
			private Attr[] sortAttributes(NamedNodeMap attrs)
			{
				int len = (attrs == null) ? 0 : attrs.getLength();
				Attr[] array;
				array = new Attr[len];
				for (int i = 0; i < len; ++i)
				{
					array[i] = (Attr) attrs.item(i);
				}
				for (int i = 0; i < len - 1; ++i)
				{
					string name = array[i].getNodeName();
					int index = i;
					for (int j = i + 1; j < len; ++j)
					{
						string curName = array[j].getNodeName();
						if (StringImpl.compareTo(curName, name) < 0)
						{
							name = curName;
							index = j;
						}
					}
					if (index != i)
					{
						Attr temp = array[i];
						array[i] = array[index];
						array[index] = temp;
					}
				}
				
				return array;
			}
			private void normalizeAndPrint(string s)
			{
				MainUtils.Serializer enclosingInstance = this;
				int len = (s == null) ? 0 : StringImpl.length(s);
				for (int i = 0; i < len; ++i)
				{
					char c = StringImpl.charAt(s, i);
					enclosingInstance.normalizeAndPrint(c);
				}
			}
			/// <summary>
			/// Escapes &lt;, &gt;, &amp; and the double quote, which covers attribute values
			/// written between double quotes; all other characters pass through.
			/// </summary>
			private void normalizeAndPrint(char c)
			{
				switch (c)
				{
					
					case '<': 
						_writer.print("&lt;");
						break;
					
					case '>': 
						_writer.print("&gt;");
						break;
					
					case '&': 
						_writer.print("&amp;");
						break;
					
					case '"': 
						_writer.print("&quot;");
						break;
					
					default: 
						_writer.print(c);
						break;
					
				}
			}
			/// <summary>
			/// Indents by one space per nesting level, so an element at depth 3 gets three spaces.
			/// </summary>
			private void indent()
			{
				if (_depth > 0)
				{
					char[] spaces = new char[_depth];
					for (int i = 0; i < _depth; ++i)
					{
						spaces[i] = ' ';
					}
					_writer.print(spaces);
				}
			}
		}
		
		#endregion
	}
}
