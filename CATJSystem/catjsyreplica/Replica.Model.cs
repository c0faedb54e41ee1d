// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica, the replica object model), used by
// (011 v2 interface, 014 ReplicaMigration, 019 IPDReplica/IPDInstance, 027, 044).
namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>
	/// The object model half of the replica: a named set of classes with their attributes and instances.
	/// As XML, a replica with a model is its name's element holding one &lt;class name extends&gt; per class:
	/// its &lt;property name&gt; (&lt;field name type multi&gt; with the value, or &lt;item&gt;s), its
	/// &lt;attribute name type multi length composition&gt; and its &lt;instance id related&gt;, each with one
	/// &lt;value name&gt; per defined attribute: the text, &lt;item&gt;s for an array, cleared="true", nil="true",
	/// or ref/refs naming instances by id. related names an instance of the same group written before.
	/// </summary>
	public partial class Replica
	{
		/// <summary>
		/// Set by the constructor or by readModel; once it is not null, getName returns it, and
		/// marshall writes the model form instead of the node tree.
		/// </summary>
		private string _modelName;
		private readonly ClassDefSet _classes = new ClassDefSet();

		/// <summary>
		/// Giving a name is enough to make hasModel true, so the replica is written as a model even
		/// before any class is created.
		/// </summary>
		public Replica(string iName)
		{
			_modelName = iName;
		}

		public virtual ClassDefSet getClasses()
		{
			return _classes;
		}

		public virtual ClassDef createClassDef(string iName)
		{
			return createClassDef(iName, null);
		}

		/// <summary>Creates a class that extends iExtended (null: a plain class).</summary>
		public virtual ClassDef createClassDef(string iName, ClassDef iExtended)
		{
			// Classes are appended in creation order, which is the order they are written in, and
			// readModel can only resolve "extends" against classes already in this list.
			ClassDef classDef = new ClassDef(iName, iExtended);
			_classes.add(classDef);
			return classDef;
		}

		/// <summary>
		/// Replicas built by ReplicaParser through the default constructor have neither a name nor
		/// classes until readModel finds class elements.
		/// </summary>
		private bool hasModel()
		{
			return _modelName != null || _classes.getCount() > 0;
		}

		private void marshallModel(java.io.Writer w)
		{
			// A null or empty model name gives the root element name "Replica".
			string name = catjsyxmlparser.Util.encodeName(_modelName == null || _modelName.Length == 0 ? "Replica" : _modelName);
			w.write("<" + name + " xmlns=\"" + catjsyxmlparser.Util.encodeAttributeValue("urn:com:quavanex:plmdataset:" + _modelName) + "\">");
			// Every instance gets a number that is unique across the whole replica, in class order
			// and then instance order. For example, class A with two instances gets 0 and 1, and
			// class B's first instance gets 2, because ids.Count is the next free number.
			System.Collections.Hashtable ids = new System.Collections.Hashtable();
			for (int c = 0; c < _classes.getCount(); c++)
				for (int i = 0; i < _classes.getItem(c).getInstances().getCount(); i++)
					ids[_classes.getItem(c).getInstances().getItem(i)] = ids.Count;
			for (int c = 0; c < _classes.getCount(); c++)
			{
				ClassDef classDef = _classes.getItem(c);
				// Only the extended class's name is written; reading looks it up by that name.
				w.write("<class" + xmlAttribute("name", classDef.getName()) + (classDef.isAnExtension() ? xmlAttribute("extends", classDef.getExtendedClassDef().getName()) : "") + ">");
				marshallProperties(w, classDef);
				for (int a = 0; a < classDef.getAttributes().getCount(); a++)
				{
					AttributeDef attribute = classDef.getAttributes().getItem(a);
					// A length of -1 (no limit) is written as "-1", and readModel also falls back
					// to -1 when the attribute is missing.
					w.write("<attribute" + xmlAttribute("name", attribute.getName()) + xmlAttribute("type", attribute.getAttributeType().getXsdType())
						+ xmlAttribute("multi", attribute.isMultiValuated() ? "true" : "false") + xmlAttribute("length", "" + attribute.getLength())
						+ xmlAttribute("composition", attribute.isCompositionMode() ? "true" : "false") + ">");
					marshallProperties(w, attribute);
					w.write("</attribute>");
				}
				for (int i = 0; i < classDef.getInstances().getCount(); i++)
				{
					Instance instance = classDef.getInstances().getItem(i);
					// related becomes the smallest id among group members numbered below this one.
					// For a group numbered 1, 4 and 6, both 4 and 6 get related="1", and 1 gets
					// none. Since numbering follows writing order, the named instance is always
					// read first. Members that are in no instance set have no id and are skipped.
					int id = (int)ids[instance];
					string related = null;
					foreach (Instance other in instance.getRelatedInstances())
						if (ids[other] != null && (int)ids[other] < id && (related == null || (int)ids[other] < int.Parse(related)))
							related = "" + ids[other];
					w.write("<instance" + xmlAttribute("id", "" + id) + (related != null ? xmlAttribute("related", related) : "") + ">");
					for (int a = 0; a < classDef.getAttributes().getCount(); a++)
					{
						AttributeDef attribute = classDef.getAttributes().getItem(a);
						// An undefined attribute writes no value element, so it stays undefined
						// when read back.
						if (!instance.isDefined(attribute))
							continue;
						object value = instance.getValue(attribute);
						w.write("<value" + xmlAttribute("name", attribute.getName()));
						// Cleared is tested before null because a cleared attribute also reads as
						// null. This keeps cleared="true" distinct from a value set to null
						// (nil="true").
						if (instance.isCleared(attribute))
							w.write(" cleared=\"true\"/>");
						else if (value == null)
							w.write(" nil=\"true\"/>");
						else if (value is Instance)
							w.write(xmlAttribute("ref", "" + ids[value]) + "/>");
						else if (value is Instance[])
						{
							// A multi-valued relationship becomes a space-separated id list such
							// as "0 3 5".
							java.lang.StringBuffer refs = new java.lang.StringBuffer();
							foreach (Instance target in (Instance[])value)
								refs.append(refs.length() > 0 ? " " : "").append("" + ids[target]);
							w.write(xmlAttribute("refs", refs.ToString()) + "/>");
						}
						else
						{
							w.write(">");
							writeValue(w, value);
							w.write("</value>");
						}
					}
					w.write("</instance>");
				}
				w.write("</class>");
			}
			w.write("</" + name + ">");
		}

		/// <summary>
		/// Each field's type is written by its ValueType name; readProperties maps "Boolean" and
		/// "Integer" back, and any other name back to String.
		/// </summary>
		private static void marshallProperties(java.io.Writer w, Element element)
		{
			foreach (Property property in element.getProperties())
			{
				w.write("<property" + xmlAttribute("name", property.getPropertyName()) + ">");
				foreach (PropertyField field in property.getPropertyFields())
				{
					w.write("<field" + xmlAttribute("name", field.getName()) + xmlAttribute("type", field.getType().getName()) + xmlAttribute("multi", field.isMultiValuated() ? "true" : "false") + ">");
					writeValue(w, field.getValue());
					w.write("</field>");
				}
				w.write("</property>");
			}
		}

		/// <summary>
		/// Returns the attribute with a leading space so calls can be concatenated straight after
		/// an element name.
		/// </summary>
		private static string xmlAttribute(string name, string value)
		{
			return " " + name + "=\"" + catjsyxmlparser.Util.encodeAttributeValue(value) + "\"";
		}

		/// <summary>A value as element text: arrays as &lt;item&gt;s, bytes in base64, dates as xs:dateTime (UTC), booleans in lower case.</summary>
		private static void writeValue(java.io.Writer w, object value)
		{
			// This is tested before System.Array because an sbyte[] is also an array; the order
			// keeps bytes as one base64 text rather than one item per byte.
			if (value is sbyte[])
				w.write(catjsyxmlparser.Util.base64((sbyte[])value));
			else if (value is System.Array)
				foreach (object item in (System.Array)value)
				{
					w.write("<item>");
					// Nested arrays become nested item elements.
					writeValue(w, item);
					w.write("</item>");
				}
			else if (value is java.util.Date || value is java.util.Calendar)
			{
				// Dates and calendars are reduced to milliseconds since 1970 and formatted in UTC,
				// so 0 is written as 1970-01-01T00:00:00.000Z; readValue's dateTime case reverses
				// this.
				long time = value is java.util.Date ? ((java.util.Date)value).getTime() : ((java.util.Calendar)value).getTime().getTime();
				w.write(new System.DateTime(1970, 1, 1, 0, 0, 0, System.DateTimeKind.Utc).AddMilliseconds(time).ToString("yyyy-MM-dd'T'HH:mm:ss.fff'Z'", System.Globalization.CultureInfo.InvariantCulture));
			}
			else if (value != null)
				w.write(catjsyxmlparser.Util.encodeValue(value is bool || value is java.lang.Boolean ? value.ToString().ToLowerInvariant() : System.Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture)));
		}

		/// <summary>
		/// Fills the model from the node tree when it holds a replica written by marshallModel (at the top, or
		/// inside the root a decoder adds); otherwise leaves the replica as a node tree.
		/// </summary>
		internal void readModel()
		{
			Node root = getRootElement();
			// When the single root has no class children but exactly one child element, that child
			// is taken as the root. This handles a wrapper a decoder adds, one level deep only.
			if (root != null && elements(root, "class").Count == 0 && elements(root, null).Count == 1)
				root = elements(root, null)[0];
			// Without class elements the replica is left as a plain node tree and hasModel stays
			// as it was.
			if (root == null || elements(root, "class").Count == 0)
				return;
			// The model name is decoded from the root element name that marshallModel encoded.
			_modelName = catjsyxmlparser.Util.decodeName(root.localName);
			System.Collections.Hashtable byId = new System.Collections.Hashtable();
			// Each entry holds the instance, the attribute definition and the value node of a ref
			// or refs, resolved after all classes are read.
			System.Collections.Generic.List<object[]> pending = new System.Collections.Generic.List<object[]>();
			foreach (Node c in elements(root, "class"))
			{
				ClassDef extended = null;
				string extendsName = attribute(c, "extends");
				// Lookup covers classes created so far, including those from this read; an unknown
				// name leaves extended null and makes a plain class.
				for (int i = 0; extendsName != null && extended == null && i < _classes.getCount(); i++)
					if (extendsName.Equals(_classes.getItem(i).getName())) extended = _classes.getItem(i);
				ClassDef classDef = createClassDef(attribute(c, "name"), extended);
				readProperties(c, classDef);
				foreach (Node a in elements(c, "attribute"))
				{
					AttributeDef def = new AttributeDef(attribute(a, "name"), AttributeType.getAttributeTypeFromXsd(attribute(a, "type")));
					def.setMultiValuation("true".Equals(attribute(a, "multi")));
					def.setLength(int.Parse(attribute(a, "length") ?? "-1"));
					def.setCompositionMode("true".Equals(attribute(a, "composition")));
					readProperties(a, def);
					classDef.getAttributes().add(def);
				}
				foreach (Node n in elements(c, "instance"))
				{
					string related = attribute(n, "related");
					// A related id not yet registered looks up as null, and createInstance(null)
					// then starts a new group.
					Instance instance = related != null ? classDef.createInstance((Instance)byId[related]) : classDef.createInstance();
					byId[attribute(n, "id")] = instance;
					foreach (Node v in elements(n, "value"))
					{
						AttributeDef def = null;
						// The value's attribute is found by name among this class's own attributes
						// only.
						for (int i = 0; def == null && i < classDef.getAttributes().getCount(); i++)
							if (classDef.getAttributes().getItem(i).getName().Equals(attribute(v, "name"))) def = classDef.getAttributes().getItem(i);
						if ("true".Equals(attribute(v, "cleared")))
							instance.clearValue(def);
						else if (attribute(v, "ref") != null || attribute(v, "refs") != null)
							pending.Add(new object[] { instance, def, v });
						else
							instance.setValue(def, "true".Equals(attribute(v, "nil")) ? null : readValue(v, def.getAttributeType().getXsdType(), def.isMultiValuated()));
					}
				}
			}
			// Relationships are set once every instance is made, as they may point forward.
			foreach (object[] p in pending)
			{
				Node v = (Node)p[2];
				// A single ref resolves to one Instance; refs resolve to an Instance[] in list
				// order, with extra spaces ignored.
				if (attribute(v, "ref") != null)
				{
					((Instance)p[0]).setValue((AttributeDef)p[1], byId[attribute(v, "ref")]);
					continue;
				}
				string[] refs = attribute(v, "refs").Split(new char[] { ' ' }, System.StringSplitOptions.RemoveEmptyEntries);
				Instance[] targets = new Instance[refs.Length];
				for (int i = 0; i < refs.Length; i++)
					targets[i] = (Instance)byId[refs[i]];
				((Instance)p[0]).setValue((AttributeDef)p[1], targets);
			}
		}

		/// <summary>
		/// Field types outside "Boolean" and "Integer" are read as strings.
		/// </summary>
		private static void readProperties(Node n, Element element)
		{
			foreach (Node p in elements(n, "property"))
			{
				Property property = new Property(attribute(p, "name"));
				foreach (Node f in elements(p, "field"))
				{
					string type = attribute(f, "type");
					bool multi = "true".Equals(attribute(f, "multi"));
					PropertyField field = new PropertyField(attribute(f, "name"), type == "Boolean" ? ValueType.Boolean : type == "Integer" ? ValueType.Integer : ValueType.String, multi);
					field.setValue(readValue(f, type == "Boolean" ? "boolean" : type == "Integer" ? "int" : "string", multi));
					property.addField(field);
				}
				element.addProperty(property);
			}
		}

		/// <summary>The value of an element as writeValue wrote it for the schema type given (an array of them for multi).</summary>
		private static object readValue(Node n, string xsd, bool multi)
		{
			System.Collections.Generic.List<Node> items = elements(n, "item");
			// A multi value, or any value with item children, becomes an array; an empty multi
			// value becomes a zero-length array. Strings get a string[] and all other types an
			// object[].
			if (multi || items.Count > 0)
			{
				object[] values = xsd == "string" ? new string[items.Count] : new object[items.Count];
				for (int i = 0; i < values.Length; i++)
					values[i] = readValue(items[i], xsd, false);
				return values;
			}
			// Only direct text children are joined; child elements inside the value are ignored.
			string text = "";
			for (int i = 0; i < n.children.size(); i++)
				if (((Node)n.children.get(i)).isText()) text += ((Node)n.children.get(i)).text;
			System.Globalization.CultureInfo inv = System.Globalization.CultureInfo.InvariantCulture;
			switch (xsd)
			{
				// Numbers are parsed with the invariant culture into the java boxed types; boolean
				// is true only for the exact text "true".
				case "int": return new java.lang.Integer(int.Parse(text, inv));
				case "short": return new java.lang.Short(short.Parse(text, inv));
				case "long": return new java.lang.Long(long.Parse(text, inv));
				case "double": return new java.lang.Double(double.Parse(text, inv));
				case "float": return new java.lang.Float(float.Parse(text, inv));
				case "boolean": return new java.lang.Boolean("true".Equals(text));
				case "base64Binary": return catjsyxmlparser.Util.base64(text);
				case "dateTime":
					// The text is read as UTC and turned back into milliseconds since 1970, the
					// inverse of writeValue.
					return new java.util.Date((long)(System.DateTime.Parse(text, inv, System.Globalization.DateTimeStyles.AdjustToUniversal | System.Globalization.DateTimeStyles.AssumeUniversal)
						- new System.DateTime(1970, 1, 1, 0, 0, 0, System.DateTimeKind.Utc)).TotalMilliseconds);
			}
			// string, IDREF and any unlisted schema type return the raw text.
			return text;
		}

		/// <summary>The child elements of n called localName (any name when null).</summary>
		private static System.Collections.Generic.List<Node> elements(Node n, string localName)
		{
			System.Collections.Generic.List<Node> found = new System.Collections.Generic.List<Node>();
			for (int i = 0; i < n.children.size(); i++)
			{
				Node c = (Node)n.children.get(i);
				// Text nodes are skipped, and a null localName matches every element.
				if (!c.isText() && (localName == null || localName.Equals(c.localName)))
					found.Add(c);
			}
			return found;
		}
	}
}
