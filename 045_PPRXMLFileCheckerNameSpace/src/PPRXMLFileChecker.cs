/*
 * Inspects a file on disk to tell whether it has a .xml extension, whether it starts with the
 * header bytes from TEACryptoServiceProvider, what description text follows that header, and which
 * Uuid its ENOVIALCA.DATA package carries. The constructor does all of this once and caches the
 * results in fields that the instance getters return. The static methods repeat the same checks on
 * each call, and each opens the file itself. An encrypted file is laid out as header bytes, then
 * description bytes, then a zero-padded TEA stream that is decrypted straight into an XmlReader.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Xml;
using TEACryptoServices;

namespace PPRXMLFileCheckerNameSpace
{
    public class PPRXMLFileChecker
    {
        /// <summary>
        /// IsValidENOVIAV5XMLFile compares a Uuid against these five with ordinal, case-sensitive
        /// equality, so a Uuid in different letter case is rejected.
        /// </summary>
        public const string PPRXMLV5_V5R15_UUID = "6bde1d830001dd38418f34aa0001f125";
        public const string PPRXMLV5_V5R16_UUID = "8386270c000007f04242c552000b2a72";
        public const string PPRXMLV5_V5R16F_UUID = "8392966a0000439d42bbf22a00031b01";
        public const string PPRXMLV5_V5R17_UUID = "0000000000000d5443e86d8a000003c7";
        public const string PPRXMLV5_V5R17F_UUID = "0000000000000d5443e86d98000003c8";
        /// <summary>
        /// Set once by the constructor; the instance Exists and IsXMLFile read it.
        /// </summary>
        private string m_file = "";
        /// <summary>
        /// These defaults remain when the file is missing, has no .xml extension or cannot be
        /// opened: IsEncrypted gives false, and GetVersionUuid and GetDescription give "".
        /// </summary>
        private bool m_encrypted = false;
        private string m_versionUuid = "";
        private string m_description = "";

        public PPRXMLFileChecker(string xmlFile)
        {
            m_file = xmlFile;

            // Extension matching ignores case, so "A.XML" is examined; any other file leaves every
            // field at its default.
            if (Exists() && IsXMLFile())
            {
                FileStream fsSrc = null;
                try
                {
                    fsSrc = new FileStream(xmlFile, FileMode.Open, FileAccess.Read);
                }
                catch
                {
                    // If the file cannot be opened, for example because access is denied, the
                    // constructor returns with the defaults.
                    return;
                }

                TEACryptoServiceProvider tea = new TEACryptoServiceProvider();
                tea.Padding = PaddingMode.Zeros;
                ICryptoTransform decryptor = tea.CreateDecryptor();

                // The encrypted payload starts right after the header and the description block;
                // if HeaderLength were 8 and DescriptionLength 64, offset would be 72.
                int offset = tea.HeaderLength + tea.DescriptionLength;
                Byte[] header = new Byte[offset + 1];
                // The prefix is read whether or not the file is encrypted; if the file is shorter,
                // the unread bytes of the new buffer stay zero.
                fsSrc.Read(header, 0, offset);

                // Starts by assuming the file is encrypted and clears the flag at the first byte
                // that differs from GetTEAHeader(), so the file counts as encrypted only if all
                // HeaderLength leading bytes match.
                m_encrypted = true;
                for (int i = 0; i < tea.HeaderLength; ++i)
                {
                    if (header[i] != tea.GetTEAHeader()[i])
                    {
                        m_encrypted = false;
                        break;
                    }
                }

                if (m_encrypted)
                {
                    string desc = "";
                    for (int i = tea.HeaderLength; i < offset; ++i)
                    {
                        // Each byte becomes one char by its numeric value, with no text encoding
                        // applied; TrimEnd then removes trailing whitespace, but '\0' is not
                        // whitespace and stays.
                        desc = desc + (Char)header[i];
                    }
                    m_description = desc.TrimEnd();
                }

                XmlReader vReader = null;
                CryptoStream csDecrypted = null;

                if (m_encrypted)
                {
                    // Moving the position explicitly makes decryption begin exactly after the
                    // description block, whatever count the earlier Read returned.
                    fsSrc.Position = offset;
                    // The CryptoStream decrypts lazily as the XmlReader pulls bytes, so decryption
                    // errors only show up while reading inside the try below.
                    csDecrypted = new CryptoStream(fsSrc, decryptor, CryptoStreamMode.Read);
                    vReader = XmlReader.Create(csDecrypted);
                }
                else
                {
                    // Only plain files get these settings; the decrypted stream is parsed with
                    // XmlReader defaults.
                    XmlReaderSettings vSettings = new XmlReaderSettings();
                    vSettings.ConformanceLevel = ConformanceLevel.Document;
                    vSettings.IgnoreWhitespace = true;
                    vSettings.IgnoreComments = true;
                    // The prefix Read advanced the stream, so it is rewound to parse from the
                    // first byte.
                    fsSrc.Position = 0;
                    vReader = XmlReader.Create(fsSrc, vSettings);
                }

                try
                {
                    if (vReader != null)
                    {
                        // The scan stops at the first start element named Package whose Type and
                        // Name match. If none matches, m_versionUuid stays ""; if the match has no
                        // Uuid attribute, GetAttribute returns null and that null is stored.
                        while (vReader.Read())
                        {
                            if (vReader.IsStartElement())
                            {
                                if ((vReader.Name == "Package") && vReader.HasAttributes)
                                {
                                    String xmlType = vReader.GetAttribute("Type");
                                    String pkgName = vReader.GetAttribute("Name");

                                    if (xmlType == "CATSpecContainer" && pkgName == "ENOVIALCA.DATA")
                                    {
                                        m_versionUuid = vReader.GetAttribute("Uuid");
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception e)
                {
                    // Parse or decryption failures are written to the console without a newline
                    // and not rethrown, so the constructor still completes with whatever Uuid was
                    // set.
                    String vString = "Exception '" + e.Message + "' occured during GetVersionUuid(\"" + xmlFile + "\").";
                    Console.Write(vString);
                }

                if (csDecrypted != null)
                {
                    // By default, closing the CryptoStream also closes fsSrc; the later
                    // fsSrc.Close() is then a repeated Close, which FileStream permits.
                    csDecrypted.Close();
                }

                fsSrc.Close();
            }
        }

        /// <summary>
        /// A null, empty or malformed path makes FileInfo throw, and the catch turns that into
        /// false; a path naming a directory also gives false.
        /// </summary>
        public bool Exists()
        {
            try
            {
                FileInfo fileInfo = new FileInfo(m_file);
                if (fileInfo.Exists)
                {
                    return true;
                }
                return false;
            }
            catch
            { }
            return false;
        }

        /// <summary>
        /// Extension includes the dot: "a.xml" gives ".xml" and true, "a.xml.bak" gives ".bak" and
        /// false, and a name with no extension gives "" and false.
        /// </summary>
        public bool IsXMLFile()
        {
            try
            {
                FileInfo fileInfo = new FileInfo(m_file);
                if (fileInfo.Extension.ToLower() == ".xml")
                {
                    return true;
                }
                return false;
            }
            catch
            { }
            return false;
        }

        /// <summary>
        /// Reports only the result cached by the constructor; the file is not read again.
        /// </summary>
        public bool IsEncrypted()
        {
            return m_encrypted;
        }

        /// <summary>
        /// Compares the Uuid cached by the constructor, so a null or "" Uuid makes this false.
        /// </summary>
        public bool IsValidENOVIAV5XMLFile()
        {
            if (m_versionUuid == PPRXMLV5_V5R15_UUID ||
                m_versionUuid == PPRXMLV5_V5R16_UUID ||
                m_versionUuid == PPRXMLV5_V5R16F_UUID ||
                m_versionUuid == PPRXMLV5_V5R17_UUID ||
                m_versionUuid == PPRXMLV5_V5R17F_UUID)
            {
                return true;
            }
            return false;
        }

        public string GetVersionUuid()
        {
            return m_versionUuid;
        }

        public string GetDescription()
        {
            return m_description;
        }

        /// <summary>
        /// Same check as the instance Exists, but on the given path instead of m_file.
        /// </summary>
        public static bool Exists(string xmlFile)
        {
            try
            {
                FileInfo fileInfo = new FileInfo(xmlFile);
                if (fileInfo.Exists)
                {
                    return true;
                }
                return false;
            }
            catch
            { }
            return false;
        }

        public static bool IsXMLFile(string xmlFile)
        {
            try
            {
                FileInfo fileInfo = new FileInfo(xmlFile);
                if (fileInfo.Extension.ToLower() == ".xml")
                {
                    return true;
                }
                return false;
            }
            catch
            { }
            return false;
        }

        /// <summary>
        /// Unlike the constructor, this does not require a .xml extension. It reads only the header
        /// bytes and closes the file before comparing them.
        /// </summary>
        public static bool IsEncrypted(string xmlFile)
        {
            if (!Exists(xmlFile))
            {
                return false;
            }

            FileStream fsSrc = null;
            try
            {
                fsSrc = new FileStream(xmlFile, FileMode.Open, FileAccess.Read);
            }
            catch
            {
                return false;
            }

            TEACryptoServiceProvider tea = new TEACryptoServiceProvider();
            tea.Padding = PaddingMode.Zeros;

            int headerLength = tea.HeaderLength;
            Byte[] header = new Byte[headerLength + 1];
            // If the file is shorter than the header, the unread bytes stay zero and are compared
            // as zeros.
            fsSrc.Read(header, 0, headerLength);
            fsSrc.Close();

            bool encrypted = true;
            for (int i = 0; i < tea.HeaderLength; ++i)
            {
                if (header[i] != tea.GetTEAHeader()[i])
                {
                    encrypted = false;
                    break;
                }
            }

            return encrypted;
        }

        /// <summary>
        /// Opens and parses the file again on every call through GetVersionUuid; a null or ""
        /// result gives false.
        /// </summary>
        public static bool IsValidENOVIAV5XMLFile(string xmlFile)
        {
            string versionUuid = GetVersionUuid(xmlFile);

            if (versionUuid == PPRXMLV5_V5R15_UUID ||
                versionUuid == PPRXMLV5_V5R16_UUID ||
                versionUuid == PPRXMLV5_V5R16F_UUID ||
                versionUuid == PPRXMLV5_V5R17_UUID ||
                versionUuid == PPRXMLV5_V5R17F_UUID)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Opens the file twice: once inside IsEncrypted to test the header, then again here to
        /// parse. A missing or unopenable file gives "".
        /// </summary>
        public static string GetVersionUuid(string xmlFile)
        {
            string uuid = "";

            if (!Exists(xmlFile))
            {
                return uuid;
            }

            XmlReader vReader = null;
            bool encrypted = IsEncrypted(xmlFile);

            FileStream fsSrc = null;
            try
            {
                fsSrc = new FileStream(xmlFile, FileMode.Open, FileAccess.Read);
            }
            catch
            {
                return uuid;
            }

            TEACryptoServiceProvider tea = new TEACryptoServiceProvider();
            tea.Padding = PaddingMode.Zeros;
            ICryptoTransform decryptor = tea.CreateDecryptor();
            CryptoStream csDecrypted = null;
            int offset;

            if (encrypted)
            {
                // Skips both the header and the description block; here nothing has been read from
                // this new stream beforehand.
                offset = tea.HeaderLength + tea.DescriptionLength;
                fsSrc.Position = offset;
                csDecrypted = new CryptoStream(fsSrc, decryptor, CryptoStreamMode.Read);
                vReader = XmlReader.Create(csDecrypted);
            }
            else
            {
                // The stream was just opened and is still at position 0, so unlike the constructor
                // no rewind is needed.
                XmlReaderSettings vSettings = new XmlReaderSettings();
                vSettings.ConformanceLevel = ConformanceLevel.Document;
                vSettings.IgnoreWhitespace = true;
                vSettings.IgnoreComments = true;
                vReader = XmlReader.Create(fsSrc, vSettings);
            }

            try
            {
                if (vReader != null)
                {
                    while (vReader.Read())
                    {
                        if (vReader.IsStartElement())
                        {
                            if ((vReader.Name == "Package") && vReader.HasAttributes)
                            {
                                String xmlType = vReader.GetAttribute("Type");
                                String pkgName = vReader.GetAttribute("Name");

                                // As in the constructor, the first CATSpecContainer package named
                                // ENOVIALCA.DATA supplies the version.
                                if (xmlType == "CATSpecContainer" && pkgName == "ENOVIALCA.DATA")
                                {
                                    uuid = vReader.GetAttribute("Uuid");
                                    break;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                // As in the constructor, the error is only written to the console, and uuid keeps
                // its value: "" when nothing matched, or null when the matching package had no
                // Uuid attribute.
                String vString = "Exception '" + e.Message + "' occured during GetVersionUuid(\"" + xmlFile + "\").";
                Console.Write(vString);
            }

            if (csDecrypted != null)
            {
                csDecrypted.Close();
            }

            fsSrc.Close();
            return uuid;
        }

        /// <summary>
        /// Reads only the header and description prefix, without parsing XML, and returns "" for a
        /// missing, unopenable or unencrypted file.
        /// </summary>
        public static string GetDescription(string xmlFile)
        {
            string description = "";

            if (!Exists(xmlFile))
            {
                return description;
            }

            FileStream fsSrc = null;
            try
            {
                fsSrc = new FileStream(xmlFile, FileMode.Open, FileAccess.Read);
            }
            catch
            {
                return description;
            }

            TEACryptoServiceProvider tea = new TEACryptoServiceProvider();
            tea.Padding = PaddingMode.Zeros;
            ICryptoTransform decryptor = tea.CreateDecryptor();

            int offset = tea.HeaderLength + tea.DescriptionLength;
            Byte[] header = new Byte[offset + 1];
            // The file is closed straight after the prefix read, because everything below works on
            // the buffer alone.
            fsSrc.Read(header, 0, offset);
            fsSrc.Close();

            bool encrypted = true;
            for (int i = 0; i < tea.HeaderLength; ++i)
            {
                if (header[i] != tea.GetTEAHeader()[i])
                {
                    encrypted = false;
                    break;
                }
            }

            if (!encrypted)
            {
                return description;
            }

            // Builds the text the same way the constructor does: one char per byte value, then
            // TrimEnd removes trailing whitespace but keeps '\0' characters.
            for (int i = tea.HeaderLength; i < offset; ++i)
            {
                description = description + (Char)header[i];
            }
            description = description.TrimEnd();

            return description;
        }
    }
}
