using System;
using System.IO;
using System.Xml;
using System.Security.Cryptography;
using COImport;		// for logging and Arguments
using TEACryptoServices;

namespace COXMLReader
{
	/// <summary>
	/// Class for XML change order input file checking: existence, extension,...
	/// </summary>
	public class COFileChecker
	{
		public const string COXML_V5R18_VersionUuid = "0000000000000d40470f865a00000003";
		/// <summary>
		/// Nothing here compares against this value. Files carrying it are reported as not valid.
		/// </summary>
		public const string COXML_V5R18_VersionUuid_Deprecated = "0000000000000d5443e86d8a000003c7";

		/// <summary>
		/// Check for existence and extension of the input xml change order file
		/// </summary>
		/// <param name="xmlFile">Full path to XML change order file</param>
		public COFileChecker(string xmlFile)
		{
			this.m_file = xmlFile;
			// A missing file, or one without an .xml extension, leaves every field at its default:
			// not encrypted, with empty uuid and description.
			if (this.Exists() && this.IsXMLFile())
			{
				// Open FileStream to be passed on to TEA decryptor or XmlReader
				// If this fails we don't want to continue
				FileStream xmlStream;
				try
				{
					xmlStream = new FileStream(xmlFile, FileMode.Open, FileAccess.Read, FileShare.Read);
				}
				catch
				{
					// If the file cannot be opened, the field defaults are kept and no exception
					// escapes the constructor.
					return;
				}

				TEACryptoServiceProvider tea = new TEACryptoServiceProvider();
				tea.Padding = PaddingMode.Zeros;
				ICryptoTransform ct = tea.CreateDecryptor();

				int headerLength = tea.HeaderLength + tea.DescriptionLength;
				byte[] firstBytes = new byte[headerLength + 1];		// need to look ahead
				// The return count is not checked. In a file shorter than the header block, the
				// unread bytes stay zero and take part in the comparison.
				xmlStream.Read(firstBytes, 0, headerLength);

				m_encrypted = true;

				// The file counts as encrypted only if every header byte matches.
				for(int i=0; i<tea.HeaderLength; i++)
				{
					if (firstBytes[i] != tea.GetTEAHeader()[i])
					{
						m_encrypted = false;
						break;
					}
				}

				if (m_encrypted)
				{
					m_description = "";
					for(int i=tea.HeaderLength; i<headerLength; i++)
					{
						// Each byte becomes one char in the range 0–255, with no text decoding.
						m_description += (char)firstBytes[i];
					}

					// TrimEnd(null) removes trailing whitespace only.
					m_description = m_description.TrimEnd(null);
				}

				// This is a replica of GetVersionUuid()
				XmlReader reader = null;
				CryptoStream cryptStreamDecrypt = null;
				// Do we have an encrypted XML file?
				if (m_encrypted)
				{
					// Set start position of FileStream to first characted after encryption header
					xmlStream.Position = headerLength;

					// Create encrypting stream
					cryptStreamDecrypt = new CryptoStream(xmlStream, ct, CryptoStreamMode.Read);

					// Default settings apply here: document conformance, with whitespace and
					// comments kept.
					reader = XmlReader.Create(cryptStreamDecrypt);
				}
				else
				{
					// reset FileStream to start
					XmlReaderSettings settings = new XmlReaderSettings();
					settings.ConformanceLevel = ConformanceLevel.Document;
					settings.IgnoreWhitespace = true;
					settings.IgnoreComments = true;

					// Reading the header advanced the stream, so the plain parse must start again
					// from byte 0.
					xmlStream.Position = 0;		// reset FileStream to start

					reader = XmlReader.Create(xmlStream, settings);
				}

				// see if we have a valid XML version
				try
				{
					if (reader != null)
					{
						// The loop stops at the first inner package. Outer packages and all later
						// content are never parsed.
						while (reader.Read())
						{
							if (reader.IsStartElement())
							{
								if (reader.Name == "Package" && reader.HasAttributes)
								{
									String type = reader.GetAttribute("Type");
									String name = reader.GetAttribute("Name");
									if (type == "CATSpecContainer" && name == "ENOVIALCA.DATA")
									{
										m_versionUuid = reader.GetAttribute("Uuid");
										break;
									}
								}
							}
						}
					}
				}
				catch (Exception ex)
				{
					// A parse failure is logged as critical, and m_versionUuid keeps whatever was
					// set before. That is usually empty, so the file then fails
					// IsValidChangeOrderXMLFile.
					System.String msg;
					msg = "Exception '" +
						  ex.Message +
						  "' occured during GetVersionUuid(\"" +
						  xmlFile +
						  "\").";
					COLogger.Instance.CriticalError(msg);
				}

				if (cryptStreamDecrypt != null)		// close encrypt stream
					cryptStreamDecrypt.Close();

				xmlStream.Close();					// close what we opened
			}
		}

		/// <summary>
		/// Check for existence
		/// </summary>
		/// <returns></returns>
		public bool Exists()
		{
			try
			{
				FileInfo fileInfo = new FileInfo(m_file);
				bool exists = fileInfo.Exists;
				if (exists)
					return true;
				else
					return false;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Check for XML extension
		/// </summary>
		/// <returns></returns>
		public bool IsXMLFile()
		{
			try
			{
				// Check Extension
				FileInfo fileInfo = new FileInfo(m_file);
				string ext = fileInfo.Extension;
				// The comparison ignores case, so ".XML" is accepted as well.
				if (ext.ToLower() == ".xml")
					return true;
				else
					return false;
			}
			catch
			{
				return false;
			}
		}

		public bool IsEncrypted()
		{
			return m_encrypted;
		}

		/// <summary>
		/// Return true, if the current XML file has the correct version UUID
		/// </summary>
		/// <returns></returns>
		public bool IsValidChangeOrderXMLFile()
		{
			return m_versionUuid == COXML_V5R18_VersionUuid;
		}

		/// <summary>
		/// Return the version uuid read from the change order file
		/// </summary>
		/// <returns></returns>
		public string GetVersionUuid()
		{
			return m_versionUuid;
		}

		/// <summary>
		/// Return the description from the change order file
		/// </summary>
		/// <returns></returns>
		public string GetDescription()
		{
			return m_description;
		}

		#region private data
			private bool m_encrypted = false;
			private string m_file = "";
			private string m_versionUuid = "";
			private string m_description = "";
		#endregion

		#region static methods

		public static bool Exists(string xmlFile)
		{
			try
			{
				FileInfo fileInfo = new FileInfo(xmlFile);
				bool exists = fileInfo.Exists;
				if (exists)
					return true;
				else
					return false;
			}
			catch
			{
				return false;
			}
		}

		public static bool IsXMLFile(string xmlFile)
		{
			try
			{
				// Check Extension
				FileInfo fileInfo = new FileInfo(xmlFile);
				string ext = fileInfo.Extension;
				if (ext.ToLower() == ".xml")
					return true;
				else
					return false;
			}
			catch
			{
				return false;
			}
		}

		public static bool IsEncrypted(string xmlFile)
		{
			if (!Exists(xmlFile))
				return false;

			FileStream xmlStream;
			try
			{
				xmlStream = new FileStream(xmlFile, FileMode.Open, FileAccess.Read, FileShare.Read);
			}
			catch
			{
				return false;
			}

			TEACryptoServiceProvider tea = new TEACryptoServiceProvider();
			tea.Padding = PaddingMode.Zeros;
			int headerLength = tea.HeaderLength;
			byte[] firstBytes = new byte[headerLength + 1];		// need to look ahead
			// Only the header is read here, not the description block.
			xmlStream.Read(firstBytes, 0, headerLength);
			xmlStream.Close();

			bool encrypted = true;

			for(int i=0; i<tea.HeaderLength; i++)
			{
				if (firstBytes[i] != tea.GetTEAHeader()[i])
				{
					encrypted = false;
					break;
				}
			}
			return encrypted;
		}

		public static bool IsValidChangeOrderXMLFile(string xmlFile)
		{
			string uuid = GetVersionUuid(xmlFile);
			return uuid == COXML_V5R18_VersionUuid;
		}

		public static string GetVersionUuid(string xmlFile)
		{
			string version = "";

			if (!Exists(xmlFile))
				return version;

			XmlReader reader = null;

			// First check if it is encrypted or not
			bool encrypted = IsEncrypted(xmlFile);

			FileStream xmlStream;
			try
			{
				xmlStream = new FileStream(xmlFile, FileMode.Open, FileAccess.Read, FileShare.Read);
			}
			catch
			{
				return version;
			}

			TEACryptoServiceProvider tea = new TEACryptoServiceProvider();
			tea.Padding = PaddingMode.Zeros;
			ICryptoTransform ct = tea.CreateDecryptor();
			CryptoStream cryptStreamDecrypt = null;

			if (encrypted)
			{
				// Set start position of FileStream to first characted after encryption header
				int start = tea.HeaderLength + tea.DescriptionLength;
				// This uses the same offset as Create and the constructor, past the header and the
				// description.
				xmlStream.Position = start;

				// Create encrypting stream
				cryptStreamDecrypt = new CryptoStream(xmlStream, ct, CryptoStreamMode.Read);

				reader = XmlReader.Create(cryptStreamDecrypt);
			}
			else
			{
				XmlReaderSettings settings = new XmlReaderSettings();
				settings.ConformanceLevel = ConformanceLevel.Document;
				settings.IgnoreWhitespace = true;
				settings.IgnoreComments = true;

				// No reset is needed because the stream was just opened at position 0.
				reader = XmlReader.Create(xmlStream, settings);
			}

			// see if we have a valid XML version
			try
			{
				if (reader != null)
				{
					while (reader.Read())
					{
						if (reader.IsStartElement())
						{
							if (reader.Name == "Package" && reader.HasAttributes)
							{
								String type = reader.GetAttribute("Type");
								String name = reader.GetAttribute("Name");
								if (type == "CATSpecContainer" && name == "ENOVIALCA.DATA")
								{
									version = reader.GetAttribute("Uuid");
									break;
								}
							}
						}
					}
				}
			}
			catch (Exception ex)
			{
                System.String msg;
				msg = "Exception '" +
						ex.Message +
						"' occured during GetVersionUuid(\"" +
						xmlFile +
						"\").";
				COLogger.Instance.CriticalError(msg);
			}

			if (cryptStreamDecrypt != null)		// close encrypt stream
				cryptStreamDecrypt.Close();

			xmlStream.Close();					// close what we opened

			return version;
		}


		public static string GetDescription(string xmlFile)
		{
			string description = "";

			if (!Exists(xmlFile))
				return description;

			FileStream xmlStream;
			try
			{
				xmlStream = new FileStream(xmlFile, FileMode.Open, FileAccess.Read, FileShare.Read);
			}
			catch
			{
				return description;
			}

			TEACryptoServiceProvider tea = new TEACryptoServiceProvider();
			tea.Padding = PaddingMode.Zeros;
			ICryptoTransform ct = tea.CreateDecryptor();
			int headerLength = tea.HeaderLength + tea.DescriptionLength;
			byte[] firstBytes = new byte[headerLength + 1];		// need to look ahead
			xmlStream.Read(firstBytes, 0, headerLength);

			xmlStream.Close();

			bool encrypted = true;

			for(int i=0; i<tea.HeaderLength; i++)
			{
				if (firstBytes[i] != tea.GetTEAHeader()[i])
				{
					encrypted = false;
					break;
				}
			}

			// Plain files have no description block and return an empty string.
			if (!encrypted)
				return description;

			for(int i=tea.HeaderLength; i<headerLength; i++)
			{
				description += (char)firstBytes[i];
			}
			// Only trailing whitespace is removed, as in the constructor.
			description = description.TrimEnd(null);

			return description;
		}

		#endregion
	}
}
