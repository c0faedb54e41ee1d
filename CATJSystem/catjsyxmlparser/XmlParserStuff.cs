// Part of the maker's framework (com.quavanex.catjsystem.catjsyxmlparser).
using System.Xml;

namespace com.quavanex.catjsystem.catjsyxmlparser
{
	/// <summary>Reads an XML document and reports it as SAX events to an <see cref="ISaxParser"/>.</summary>
	public class XmlParserStuff
	{
		/// <summary>
		/// Parses the whole document from <paramref name="reader"/>. With <paramref name="namespaceAware"/>
		/// the handler gets namespace URIs, local names and prefix mappings; otherwise uri and local name
		/// are empty and only the qualified name is set. With <paramref name="validate"/> and a schema
		/// location from the handler, the document is validated against that schema.
		/// </summary>
		public static void extract(ISaxParser parser, java.io.Reader reader, bool validate, bool namespaceAware)
		{
			XmlReaderSettings settings = new XmlReaderSettings();
			settings.DtdProcessing = DtdProcessing.Ignore;
			// Whitespace nodes are kept, so they reach characters through the Whitespace case
			// below.
			settings.IgnoreWhitespace = false;
			// A schema is used only when validate is true and the handler returns a location. A
			// null location parses without validation.
			string schema = validate ? parser.getSchemaLocation() : null;
			if (schema != null)
			{
				settings.ValidationType = ValidationType.Schema;
				settings.Schemas.Add(null, schema);
			}
			try
			{
				using (XmlReader xr = XmlReader.Create(new JavaTextReader(reader), settings))
				{
					// One list of declared prefixes per open element, so the endPrefixMapping
					// calls can follow that element's end.
					System.Collections.Generic.Stack<System.Collections.Generic.List<string>> prefixes = new System.Collections.Generic.Stack<System.Collections.Generic.List<string>>();
					parser.startDocument();
					while (xr.Read())
					{
						switch (xr.NodeType)
						{
							case XmlNodeType.Element:
								// Read while the reader is still on the element; the attribute
								// loop moves it away.
								bool empty = xr.IsEmptyElement;
								string uri = namespaceAware ? xr.NamespaceURI : "";
								string local = namespaceAware ? xr.LocalName : "";
								string qName = xr.Name;
								ParserAttributes atts = new ParserAttributes();
								System.Collections.Generic.List<string> declared = new System.Collections.Generic.List<string>();
								if (xr.MoveToFirstAttribute())
								{
									do
									{
										// xmlns and xmlns:p attributes are declarations. When
										// namespaceAware is false, they go to the handler as
										// ordinary attributes.
										bool isNs = xr.Name == "xmlns" || xr.Prefix == "xmlns";
										if (isNs && namespaceAware)
										{
											// xmlns:a="u" gives prefix "a"; xmlns="u" gives "".
											// The mapping is sent before startElement of the
											// element that declares it.
											string prefix = xr.Prefix == "xmlns" ? xr.LocalName : "";
											declared.Add(prefix);
											parser.startPrefixMapping(prefix, xr.Value);
										}
										else
											atts.addAttribute(namespaceAware ? xr.NamespaceURI : "", namespaceAware ? xr.LocalName : "", xr.Name, "CDATA", xr.Value);
									} while (xr.MoveToNextAttribute());
									// Returns to the element, so the next Read continues after it
									// and not from an attribute.
									xr.MoveToElement();
								}
								parser.startElement(uri, local, qName, atts);
								// An element written as <a/> yields no EndElement node, so its end
								// and its mappings are sent here. Otherwise the list waits on the
								// stack for EndElement.
								if (empty)
								{
									parser.endElement(uri, local, qName);
									endMappings(parser, declared);
								}
								else
									prefixes.Push(declared);
								break;
							case XmlNodeType.EndElement:
								parser.endElement(namespaceAware ? xr.NamespaceURI : "", namespaceAware ? xr.LocalName : "", xr.Name);
								// Pops the list pushed at the matching start, because elements
								// close in reverse order.
								endMappings(parser, prefixes.Pop());
								break;
							case XmlNodeType.Text:
							case XmlNodeType.CDATA:
							case XmlNodeType.Whitespace:
							case XmlNodeType.SignificantWhitespace:
								// Each text node is sent whole, so start is 0 and length is the
								// full value length.
								char[] text = xr.Value.ToCharArray();
								parser.characters(text, 0, text.Length);
								break;
						}
					}
					parser.endDocument();
				}
			}
			catch (XmlException e)
			{
				// Parse and schema errors, validation failures included, are rethrown as
				// ParserException carrying only the message. endDocument is then not called.
				throw new ParserException(e.Message);
			}
			catch (System.Xml.Schema.XmlSchemaException e)
			{
				throw new ParserException(e.Message);
			}
		}

		private static void endMappings(ISaxParser parser, System.Collections.Generic.List<string> declared)
		{
			// Ends the mappings in reverse order of declaration.
			for (int i = declared.Count - 1; i >= 0; i--)
				parser.endPrefixMapping(declared[i]);
		}

		/// <summary>A .NET TextReader over a java.io.Reader.</summary>
		private class JavaTextReader : System.IO.TextReader
		{
			private readonly java.io.Reader _reader;
			/// <summary>
			/// -2 means nothing is peeked, since -1 already means end of stream from read.
			/// </summary>
			private int _peeked = -2;
			public JavaTextReader(java.io.Reader reader) { _reader = reader; }
			public override int Peek() { if (_peeked == -2) _peeked = _reader.read(); return _peeked; }
			public override int Read() { if (_peeked != -2) { int c = _peeked; _peeked = -2; return c; } return _reader.read(); }
			public override int Read(char[] buffer, int index, int count)
			{
				if (count == 0) return 0;
				// After a Peek, only the one peeked character is returned; a peeked end of stream
				// returns 0.
				if (_peeked != -2)
				{
					if (_peeked < 0) return 0;
					buffer[index] = (char)_peeked; _peeked = -2; return 1;
				}
				int n = _reader.read(buffer, index, count);
				// java read returns -1 at the end, while TextReader expects 0.
				return n < 0 ? 0 : n;
			}
		}
	}
}
