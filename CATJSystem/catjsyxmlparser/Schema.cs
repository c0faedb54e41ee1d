// Part of the maker's framework (com.quavanex.catjsystem.catjsyxmlparser), used by
// (014 pprreplica.ReplicaParser, which derives from it and switches on the tokens of schemaTree).
namespace com.quavanex.catjsystem.catjsyxmlparser
{
	/// <summary>
	/// Base of the SAX handlers that read XML schemas. SCHEMAWORDS holds the XSD element names, indexed by
	/// token (0 = an unknown tag); schemaTree maps each name to { its token, the tokens of the elements it
	/// may be a child of }. insertSchema parses another schema file into the same handler.
	/// </summary>
	public abstract class Schema : ISaxParser
	{
		public static readonly string[] SCHEMAWORDS = new string[] {
			"", "all", "annotation", "any", "anyAttribute", "appinfo", "attribute", "attributeGroup", "choice",
			"complexContent", "complexType", "documentation", "element", "enumeration", "extension", "field",
			"fractionDigits", "group", "import", "include", "key", "keyref", "length", "list", "maxExclusive",
			"maxInclusive", "maxLength", "minExclusive", "minInclusive", "minLength", "notation", "pattern",
			"redefine", "restriction", "schema", "selector", "sequence", "simpleContent", "simpleType",
			"totalDigits", "union", "unique", "whiteSpace" };

		public static readonly java.util.Hashtable schemaTree = buildSchemaTree();

		private static java.util.Hashtable buildSchemaTree()
		{
			int[] facetParents = { 33 };
			int[] particleParents = { 10, 17, 36, 8, 14, 33 };
			int[] attributeParents = { 34, 10, 7, 14, 33 };
			int[] annotationParents = new int[SCHEMAWORDS.Length - 1];
			for (int i = 1; i < SCHEMAWORDS.Length; i++) annotationParents[i - 1] = i;
			object[][] rules = {
				new object[] { 1, particleParents }, new object[] { 2, annotationParents }, new object[] { 3, new int[] { 36, 8 } },
				new object[] { 4, attributeParents }, new object[] { 5, new int[] { 2 } }, new object[] { 6, attributeParents },
				new object[] { 7, new int[] { 34, 10, 7, 14, 33, 32 } }, new object[] { 8, particleParents }, new object[] { 9, new int[] { 10 } },
				new object[] { 10, new int[] { 34, 12, 32 } }, new object[] { 11, new int[] { 2 } }, new object[] { 12, new int[] { 34, 36, 8, 1 } },
				new object[] { 13, facetParents }, new object[] { 14, new int[] { 9, 37 } }, new object[] { 15, new int[] { 20, 21, 41 } },
				new object[] { 16, facetParents }, new object[] { 17, new int[] { 34, 10, 36, 8, 14, 33, 32 } }, new object[] { 18, new int[] { 34 } },
				new object[] { 19, new int[] { 34 } }, new object[] { 20, new int[] { 12 } }, new object[] { 21, new int[] { 12 } },
				new object[] { 22, facetParents }, new object[] { 23, new int[] { 38 } }, new object[] { 24, facetParents },
				new object[] { 25, facetParents }, new object[] { 26, facetParents }, new object[] { 27, facetParents },
				new object[] { 28, facetParents }, new object[] { 29, facetParents }, new object[] { 30, new int[] { 34 } },
				new object[] { 31, facetParents }, new object[] { 32, new int[] { 34 } }, new object[] { 33, new int[] { 38, 9, 37 } },
				new object[] { 34, new int[0] }, new object[] { 35, new int[] { 20, 21, 41 } }, new object[] { 36, particleParents },
				new object[] { 37, new int[] { 10 } }, new object[] { 38, new int[] { 34, 6, 12, 33, 23, 40, 32 } },
				new object[] { 39, facetParents }, new object[] { 40, new int[] { 38 } }, new object[] { 41, new int[] { 12 } },
				new object[] { 42, facetParents } };
			java.util.Hashtable tree = new java.util.Hashtable();
			foreach (object[] rule in rules)
			{
				int token = (int)rule[0];
				int[] parents = (int[])rule[1];
				int[] suited = new int[parents.Length + 1];
				suited[0] = token;
				System.Array.Copy(parents, 0, suited, 1, parents.Length);
				tree.put(SCHEMAWORDS[token], suited);
			}
			return tree;
		}

		public abstract void startDocument();
		public abstract void endDocument();
		public abstract void startPrefixMapping(string prefix, string uri);
		public abstract void endPrefixMapping(string prefix);
		public abstract void startElement(string uri, string localName, string qName, ParserAttributes attributes);
		public abstract void endElement(string uri, string localName, string qName);
		public abstract void characters(char[] ch, int start, int length);
		public abstract string getSchemaLocation();

		public virtual bool isNamespaceAware()
		{
			return true;
		}

		/// <summary>
		/// Parses the schema file at iLocation into iParser (its start/endDocument bracket the file).
		/// False when the file cannot be read.
		/// </summary>
		public virtual bool insertSchema(string iLocation, ISaxParser iParser)
		{
			java.io.File file = new java.io.File(iLocation);
			if (!file.exists()) return false;
			java.io.Reader reader = new java.io.InputStreamReader(new java.io.FileInputStream(file), "UTF8");
			try
			{
				XmlParserStuff.extract(iParser, reader, false, iParser.isNamespaceAware());
			}
			finally
			{
				reader.close();
			}
			return true;
		}

		public virtual object MemberwiseClone()
		{
			return base.MemberwiseClone();
		}
	}
}
