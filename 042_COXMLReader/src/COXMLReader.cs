using System;
using System.IO;
using System.Xml;
using System.Xml.Schema;
using System.Security.Cryptography;
using COImport;
using TEACryptoServices;

namespace COXMLReader
{
	/// <summary>
	/// Summary description for COXMLReader.
	/// </summary>
	public class COXMLReader : XmlTextReader
	{
		#region Types

			public enum PackageType
			{
				Unknown = -1,
				Inner,
				Outer
			};

			public enum InstanceType
			{
				Unknown = -1,
				ChangeOrder,
				PartInstance,
				ProductSpecification
			};

			public enum ElementType
			{
				Unknown = -1,
				Package,
				Instance,
				Attribute,
				Value,
				Target
			};

		#endregion

		/// <summary>
		/// Construct a COXMLReader.
		/// </summary>
		/// <param name="fileName">Name of the XML file.</param>
		/// <param name="xmlFile">FileStream of the XML file.</param>
		/// <param name="xmlSettings">Reader settings</param>
		private COXMLReader(String fileName, FileStream xmlFile, XmlReaderSettings xmlSettings) : base(xmlFile)
		{
			m_xmlFile = fileName;
			// Leaving the resolver null stops the reader from fetching external DTDs or entities
			// referenced by the file.
			XmlResolver = null;
			// Whitespace-only text outside xml:space="preserve" is skipped, so Read() lands on
			// elements rather than indentation nodes.
			WhitespaceHandling = WhitespaceHandling.Significant;
		}

		// for decryption:
		private COXMLReader(String fileName, CryptoStream xmlEncryptedFile) : base(xmlEncryptedFile)
		{
			m_xmlFile = fileName;
			// The encrypted path keeps the XmlTextReader default of WhitespaceHandling.All.
			// Whitespace nodes from decrypted files therefore do reach callers of Read().
			XmlResolver = null;
		}

		/// <summary>
		/// Orchestrate instance creation. Check that the file exists and if it is encrypted, call corresponding constructor.
		/// </summary>
		/// <param name="xmlFile">Full path to XML changes file</param>
		public static COXMLReader Create(string xmlFile)
		{
			COXMLReader xmlReader = null;
			// Returns null for a missing or unreadable path, so callers must check the result
			// before use.
			if (!COFileChecker.Exists(xmlFile))	// file exists?
				return null;

			bool encrypted = false;
			// This opens and closes the file on its own, only to compare the header bytes, before
			// the stream below is opened.
			if (COFileChecker.IsEncrypted(xmlFile))
				encrypted = true;								// remember if encrypted or plain XML

			// Common part is to create a FileStream
			FileStream fs = new FileStream(xmlFile, FileMode.Open, FileAccess.Read, FileShare.Read);
			if (fs != null)
			{
				// We always use XmlTextReader (after decryption!), so need a dummy settings object
				XmlReaderSettings xmlSettings = new XmlReaderSettings();
				xmlSettings.ConformanceLevel = ConformanceLevel.Fragment;
				xmlSettings.IgnoreWhitespace = true;
				xmlSettings.IgnoreComments = true;

				if (encrypted)
				{
					// get the description immediately
					string description = COFileChecker.GetDescription(xmlFile);

					// set up decryption object
					TEACryptoServiceProvider tea = new TEACryptoServiceProvider();
					// Zero padding must match the settings used in COFileChecker, so both places
					// decrypt the same bytes.
					tea.Padding = PaddingMode.Zeros;
					ICryptoTransform ct = tea.CreateDecryptor();

					// Set start position of FileStream to first character after encryption header
					int start = tea.HeaderLength + tea.DescriptionLength;
					fs.Position = start;

					// Create encrypting stream
					CryptoStream cryptStreamDecrypt = new CryptoStream(fs, ct, CryptoStreamMode.Read);

					// The reader reads through the chain reader, CryptoStream and FileStream, so
					// the whole chain is released when the reader is closed.
					xmlReader = new COXMLReader(xmlFile, cryptStreamDecrypt);	// XmlReader reads from the decrypted stream

					if (xmlReader != null)
					{
						xmlReader.Description = description;
						xmlReader.m_encrypted = true;
					}
				}
				else
				{
					xmlReader = new COXMLReader(xmlFile, fs, xmlSettings);		// XmlReader reads from the FileStream directly
				}
			}

			return xmlReader;
		}


		/// <summary>
		/// Destructor for COXMLReader.
		/// </summary>
		~COXMLReader()
		{
		}

		/// <summary>
		/// Force the COXMLReader into "Analyze" mode, writing statistical information to the log file.
		/// </summary>
		public bool AnalyzeMode
		{
			get { return m_analyze; }
			set { m_analyze = value; }
		}

		/// <summary>
		/// Get the description of this change file.
		/// </summary>
		/// <returns>Description of the change order file.</returns>
		public string Description
		{
			get { return m_description; }
			set { m_description = value; }
		}

		/// <summary>
		/// Check whether this XML file was encrypted
		/// </summary>
		/// <returns>true = encrypted, false = plain XML</returns>
		public bool IsEncrypted()
		{
			return m_encrypted;
		}

		/// <summary>
		/// Move on to the next element in the XML file.
		/// </summary>
		/// <returns></returns>
		public override bool Read()
		{
			// Errors are sticky: after SetError records one, every Read and Read* method refuses
			// to continue.
			if (m_sawErrors)
				return false;

			// Once StartElement has been called, a level back at zero means the outermost tracked
			// element is finished. Reading stops there instead of moving on to trailing content.
			if (m_parsingStarted && m_level <= 0)
				return false;
			
			if (EOF)
				return false;
			
			return base.Read();
		}

		/// <summary>
		/// Read the current package element.
		/// </summary>
		/// <returns>true if the current element is a package element, false otherwise.</returns>
		public bool ReadPackage()
		{
			if (m_sawErrors)
				return false;

			// Any Package element returns true. Only the two known Type/Name pairs change
			// m_currentPackage, so other packages leave the previous value in place.
			if (Name == "Package")
			{
				if (HasAttributes)
				{
					string type = GetAttribute("Type");
					string name = GetAttribute("Name");
					string uuid = GetAttribute("Uuid");

					if (type == "OSM" && name == "Root")
					{
						m_currentPackage = PackageType.Outer;
						Log("Package (outer): " + uuid + " " + type + "=" + name);
					}
					else if (type == "CATSpecContainer" && name == "ENOVIALCA.DATA")
					{
						m_currentPackage = PackageType.Inner;
						Log("Package (inner): " + uuid + " " + type + "=" + name);
						// The inner package's Uuid is the format version that
						// IsValidChangeOrderXMLFile checks.
						m_versionUuid = uuid;
					}
				}
				return true;
			}
			return false;
		}

		/// <summary>
		/// Get information about the current type of packing.
		/// </summary>
		/// <returns>For more information read ReadPackage(). </returns>
		public PackageType GetPackage()
		{
			return m_currentPackage;
		}


		/// <summary>
		/// Return the version uuid read from the change order file
		/// </summary>
		/// <returns></returns>
		public String GetVersionUuid()
		{
			return m_versionUuid;
		}

		/// <summary>
		/// Return true, if the current XML file has the correct version UUID
		/// </summary>
		/// <returns></returns>
		public bool IsValidChangeOrderXMLFile()
		{
			// This is an exact string comparison. It stays false until ReadPackage has seen an
			// inner package.
			return m_versionUuid == COXML_V5R18_VersionUuid;
		}

		/// <summary>
		/// Check for the type of the current element.
		/// </summary>
		/// <returns>Lets you know if the current element is a package, instance, attribute, value or target. For more information read ReadPackage(). </returns>
		public ElementType ReadElement()
		{
			// Despite its name this does not advance the reader. It only classifies the current
			// node's Name, like GetElement, but it honours the error flag.
			if (m_sawErrors)
				return ElementType.Unknown;

			if (Name == "Instance")
				return ElementType.Instance;
			if (Name == "Attribute")
				return ElementType.Attribute;
			if (Name == "Value")
				return ElementType.Value;
			if (Name == "Target")
				return ElementType.Target;
			if (Name == "Package")
				return ElementType.Package;

			return ElementType.Unknown;
		}

		/// <summary>
		/// Same as ReadElement, but doesn't cause an XML read.
		/// </summary>
		/// <returns>For more information read ReadElement(). </returns>
		public ElementType GetElement()
		{
			if (Name == "Instance")
				return ElementType.Instance;
			if (Name == "Attribute")
				return ElementType.Attribute;
			if (Name == "Value")
				return ElementType.Value;
			if (Name == "Target")
				return ElementType.Target;
			if (Name == "Package")
				return ElementType.Package;

			return ElementType.Unknown;
		}

		#region Get naming elements

		/// <summary>
		/// Get the unique ID for the current instance. 
		/// </summary>
		/// <remarks>If it is a part instance then the ID is the name. Otherwise the ID is the unique UUID.</remarks>
		public string GetId()
		{
			return m_currentId;
		}

		/// <summary>
		/// Get the UUID for the current instance. 
		/// </summary>
		public string GetUuid()
		{
			return m_currentUuid;
		}

		/// <summary>
		/// Get the name of the current instance. If for example the instance is a part instance then the value returned would be "3A0001".
		/// </summary>
		public string GetName()
		{
			return m_currentName;
		}

		/// <summary>
		/// Get the alias of the current instance.
		/// </summary>
		public string GetAlias()
		{
			return m_currentAlias;
		}

		/// <summary>
		/// Get the type of the current instance. If for example the instance were a part instance then the type returned would be "PartInstance".
		/// </summary>
		public string GetType()
		{
			return m_currentType;
		}
		#endregion

		/// <summary>
		/// Read in the parameters associated with the current instance type.
		/// </summary>
		/// <returns>For more information about what the return values mean read GetInstance()</returns>
		public InstanceType ReadInstance()
		{
			if (m_sawErrors)
				return InstanceType.Unknown;

			// An Instance element without attributes returns Unknown and leaves all
			// current-instance fields unchanged.
			if (Name == "Instance" && HasAttributes == true)
			{
				m_currentType = GetAttribute("Type");
				m_currentName = GetAttribute("Name");
				m_currentAlias = GetAttribute("Alias");
				m_currentUuid = GetAttribute("Uuid");
				// An unrecognised Type still overwrites the name, uuid and alias fields. The id is
				// cleared and m_currentInstanceType is set to Unknown, and that value is
				// returned.
				if ( m_currentType == "ChangeOrder")
				{
					// Change orders are identified by Uuid. Part instances and product
					// specifications are identified by Name.
					m_currentId = m_currentUuid;
					Log("Instance: " + m_currentUuid + " ChangeOrder=" + m_currentName);
					m_currentInstanceType = InstanceType.ChangeOrder;
				}
				else if ( m_currentType == "PartInstance")
				{
					m_currentId = m_currentName;
					Log("Instance: " + m_currentUuid + " PartInstance=" + m_currentName);
					m_currentInstanceType = InstanceType.PartInstance;
				}
				else if (m_currentType == "VPMProductSpecification")
				{
					m_currentId = m_currentName;
					Log("Instance: " + m_currentUuid + " VPMProductSpecification=" + m_currentName);
					m_currentInstanceType = InstanceType.ProductSpecification;
				}
				else
				{
					m_currentId = "";
					m_currentInstanceType = InstanceType.Unknown;
				}
				return m_currentInstanceType;
			}

			return COXMLReader.InstanceType.Unknown;
		}
		
		/// <summary>
		/// Get the current type of instance.
		/// </summary>
		/// <returns>Lets you know what type of instance -- example: part instance (pjat database), change order (ds database), etc -- is the current instance. For more information about this parameter read ReadInstance()</returns>
		public InstanceType GetInstance()
		{
			return m_currentInstanceType;
		}

		public void SetInstance(InstanceType instance)
		{
			m_currentInstanceType = instance;
		}

		/// <summary>
		/// Read in and get the attribute for the current instance.
		/// </summary>
		/// <returns></returns>
		public bool ReadAttribute()
		{
			if (m_sawErrors)
				return false;

			if (Name == "Attribute")
			{
				if (HasAttributes)
				{
					// An Attribute element without attributes still returns true but keeps the
					// previous attribute name.
					m_currentAttribute = GetAttribute("Name");
					Log("Attribute: " + m_currentAttribute);
				}
				return true;
			}
			return false;
		}

		/// <summary>
		/// Get the attribute for the current instance. These values can be: Id, PartId, ParentCID, Child, Quantity, ObjectId, ParentOID, Invalid, Component, State, Alias, ProductIdentifier, Class, and LINK_Product_Part.
		/// </summary>
		public string GetAttribute()
		{
			return m_currentAttribute;
		}

		/// <summary>
		/// Read in and get the link, relation, or OID for the current instance.
		/// </summary>
		/// <returns></returns>
		public bool ReadTarget()
		{
			if (m_sawErrors)
				return false;

			if (Name == "Target" && HasAttributes)
			{
				string target = GetAttribute("Name");
				target = GetAttribute("Uuid");
				// The stored target is the Uuid attribute of the Target element.
				m_currentTarget = target;
				Log("Target: " + m_currentTarget);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Get the link, relation, or OID for the current instance. It contains what it links to, relates to, or points to.
		/// </summary>
		public string GetTarget()
		{
			return m_currentTarget;
		}

		/// <summary>
		/// Read the attribute value associated with the current attribute and instance.
		/// </summary>
		public bool ReadValue()
		{
			if (m_sawErrors)
				return false;

			if (Name == "Value")
			{
				if (HasAttributes)
				{
					// The value comes from the "Value" XML attribute, not from the element's text
					// content.
					m_currentValue = GetAttribute("Value");
					Log("Value: " + m_currentValue);
				}
				return true;
			}
			return false;
		}

		/// <summary>
		/// Get the value of the current attribute for the current instance.
		/// </summary>
		public string GetValue()
		{
			return m_currentValue;
		}

		/// <summary>
		/// Signals that we are starting to read an element (used for analyzes only).
		/// </summary>
		public void StartElement()
		{
			m_parsingStarted = true;
			m_level++;
			// The indent grows by two spaces per nesting level. Log prefixes analyze output with
			// it.
			m_indent += "  ";
		}

		/// <summary>
		/// Signals that we are done (but maybe not finished) reading an element (used for analyzes only).
		/// </summary>
		public void EndElement()
		{
			// This is really useful, if the "<" is not closed, because then the parser replaces ReadTo(">") with End-of-File
			m_level--;
			// Back at the top level, the indent is reset outright rather than trimmed.
			if (m_level == 0)
				m_indent = "";
			else
				m_indent = m_indent.Substring(0, m_indent.Length-2);
		}

		/// <summary>
		/// Check to see if there were any errors encountered while reading in elements.
		/// </summary>
		public bool SawErrors()
		{
			return m_sawErrors;
		}

		/// <summary>
		/// Get the last error that occurred.
		/// </summary>
		public string GetLastError()
		{
			return m_lastError;
		}

		/// <summary>
		/// Sets the last error that occurred to the value specified in 'error'.
		/// </summary>
		public void SetError(string error)
		{
			// Only the first non-empty error is kept; later errors are logged but do not replace
			// it. An empty string neither records an error nor stops reading.
			if (m_lastError == "")
			{
				m_lastError = error;
				if (m_lastError != "")
					m_sawErrors = true;
			}
			// Every error goes to the log, whether or not analyze mode is on.
			COLogger.Instance.Log(error);
		}

		/// <summary>
		/// Log a line of text given in 'logLine' to the log.
		/// </summary>
		public void Log(string logLine)
		{
			// Progress lines are written only in analyze mode.
			if (AnalyzeMode)
			{
				string line = m_indent + logLine;
				COLogger.Instance.LogNoTime(line);
			}
		}

		#region Private data
			private bool					m_parsingStarted;
			private int					m_level;
			private bool				m_analyze;
			private bool				m_sawErrors;

			private PackageType			m_currentPackage	= PackageType.Unknown;
			private InstanceType		m_currentInstanceType= InstanceType.Unknown;

			private string 				m_xmlFile			= "";
			private string				m_versionUuid		= "";
			private string				m_lastError			= "";
			private string				m_currentId			= "";
			private string				m_currentUuid		= "";
			private string				m_currentName		= "";
			private string				m_currentAlias		= "";
			private string				m_currentType		= "";
			private string				m_currentAttribute	= "";
			private string				m_currentValue		= "";
			private string				m_currentTarget		= "";
			private string	 			m_indent 			= "";

			private bool				m_encrypted;
			private string				m_description		= "";

			/// <summary>
			/// This must equal COFileChecker.COXML_V5R18_VersionUuid, or the two validity checks
			/// disagree.
			/// </summary>
			private readonly string COXML_V5R18_VersionUuid = "0000000000000d40470f865a00000003";

		#endregion
	}
}
