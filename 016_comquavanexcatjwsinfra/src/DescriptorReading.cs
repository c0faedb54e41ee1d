namespace com.quavanex.catjwsinfra
{
	using System.Xml;

	/// <summary>
	/// Reading of the descriptor files: an XML document whose root element holds one child
	/// element per property (namespaces are not looked at), e.g.
	/// &lt;id&gt;urn:com:quavanex:route:fw:Cart&lt;/id&gt;&lt;javaInterface&gt;a.b.ICart&lt;/javaInterface&gt;.
	/// </summary>
	internal class DescriptorDocument
	{
		private readonly System.Xml.XmlElement _root;

		public DescriptorDocument(java.io.File file)
		{
			XmlDocument doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.Load(file.getPath());
			_root = doc.DocumentElement;
		}

		public System.Xml.XmlElement getRoot() => _root;

		/// <summary>The trimmed text of the first child element called <paramref name="tag"/> of <paramref name="parent"/>, or null.</summary>
		public static string text(System.Xml.XmlElement parent, string tag)
		{
			foreach (XmlNode n in parent.ChildNodes)
				if (n is System.Xml.XmlElement && n.LocalName == tag)
					return n.InnerText.Trim();
			return null;
		}

		public string text(string tag) => text(_root, tag);
	}

	public partial class InterfaceDescriptor
	{
		/// <summary>
		/// Reads an .xmlid file (id, javaInterface, cppInterface); the WSDL file may be null.
		/// Null when the file cannot be read or has no id.
		/// </summary>
		private static InterfaceDescriptor readDescriptor(java.io.File xmlidFile, java.io.File wsdlFile)
		{
			try
			{
				DescriptorDocument doc = new DescriptorDocument(xmlidFile);
				string id = doc.text(ID_TAG);
				if (id == null)
					return null;
				return new InterfaceDescriptor(id, doc.text(JAVAINTERFACE_TAG), doc.text(CPPINTERFACE_TAG), xmlidFile, wsdlFile);
			}
			catch (global::System.Exception e)
			{
				if (trace.isActivated())
					trace.println("Invalid interface descriptor " + xmlidFile + ": " + e.Message);
				return null;
			}
		}
	}

	public partial class ServiceDescriptor
	{
		/// <summary>
		/// Reads an .xmlsd file: id, interfaceId, description, implementation, language (java, cpp
		/// or com; java when absent), cppApplication, poolSize (1 when absent), runsOnClient and
		/// categories/category/(categoryId, categoryValue). Null when the file cannot be read, has
		/// no id or names an unknown interface.
		/// </summary>
		private static ServiceDescriptor readDescriptor(java.io.File file)
		{
			try
			{
				DescriptorDocument doc = new DescriptorDocument(file);
				string id = doc.text(ID_TAG);
				InterfaceDescriptor itf = InterfaceDescriptor.getDescriptor(doc.text(INTERFACEID_TAG));
				if (id == null || itf == null)
					return null;
				string lang = doc.text(LANGUAGE_TAG);
				Language language = "cpp".Equals(lang) ? Language.CPP_LANGUAGE : "com".Equals(lang) ? Language.COM_LANGUAGE : Language.JAVA_LANGUAGE;
				string poolSize = doc.text(POOLSIZE_TAG);
				java.util.Hashtable categories = new java.util.Hashtable();
				foreach (XmlNode list in doc.getRoot().ChildNodes)
					if (list is System.Xml.XmlElement && list.LocalName == CATEGORIES_TAG)
						foreach (XmlNode category in list.ChildNodes)
							if (category is System.Xml.XmlElement && category.LocalName == CATEGORY_TAG)
							{
								string name = DescriptorDocument.text((System.Xml.XmlElement)category, CATEGORYID_TAG);
								string value = DescriptorDocument.text((System.Xml.XmlElement)category, CATEGORYVALUE_TAG);
								if (name != null && value != null)
									categories.put(name, value);
							}
				return new ServiceDescriptor(id, itf, doc.text(DESCRIPTION_TAG), doc.text(IMPLEMENTATION_TAG), language, doc.text(CPPAPPLICATION_TAG),
					string.IsNullOrEmpty(poolSize) ? 1 : int.Parse(poolSize), "true".Equals(doc.text(RUNSONCLIENT_TAG)), categories, file);
			}
			catch (global::System.Exception e)
			{
				if (trace.isActivated())
					trace.println("Invalid service descriptor " + file + ": " + e.Message);
				return null;
			}
		}
	}
}
