namespace com.quavanex.catjsystem.catjsyscriptengine
{
	public partial class CATScriptWriter
	{
		/**
		 * generates a script with a specific syntax
		 */
		public const int SCRIPT = 0;
		/**
		 * generates a script with Java syntax
		 */
		public const int JAVA = 1;

		private int _language;
		private java.io.OutputStream _output;

		private object _typesConverter;

		private java.util.Hashtable _importClasses;

		/**
		 * indentation level
		 */
		private int _indent;

		/**
		 * indentation needed
		 */
		private bool _newline;

		/// <summary>
		/// Escape prefix shared with the interpreter's string reader; changing it breaks scripts
		/// written earlier.
		/// </summary>
		public static char _specialChar = (char)0xA7;
		/// <summary>
		/// Each pair is raw char then code: a tab is written as the special char followed by 't'.
		/// </summary>
		public static char[][] _stringEncoderTab = {
			new char[] { '\\', '\\' },
			new char[] { '"', '\"' },
			new char[] { '\t', 't' },
			new char[] { '\n', 'n' },
			new char[] { '\r', 'r' }
		};

		public CATScriptWriter(java.io.OutputStream iOutput)
			: this(iOutput, SCRIPT)
		{
		}

		/**
		 * @param iOutput output stream where functions call will be written
		 * @param iLang SCRIPT or JAVA language for functions call
		 */
		public CATScriptWriter(java.io.OutputStream iOutput, int iLang)
		{
			// Overwritten just below by iLang.
			_language = SCRIPT;
			_indent = 0;	// number of tabulations
			_output = iOutput;
			_typesConverter = this;
			_importClasses = new java.util.Hashtable();
			_language = iLang;
		}

		public virtual int getLanguage()
		{
			return _language;
		}

		public virtual void close()
		{
			_output.flush();
			_output.close();
		}

		/**
		 * increment indentation
		 */
		public virtual void addIndent()
		{
			_indent++;
		}

		/**
		 * decrement indentation
		 */
		public virtual void removeIndent()
		{
			_indent--;
		}

		/**
		 * write indentation
		 */
		private void writeIndent()
		{
			// A negative indent writes nothing, so an extra removeIndent goes unnoticed until a
			// later addIndent.
			for(int i=0;i<_indent;i++)
				_output.write('\t');
		}

		public virtual void write(string iStr)
		{
			// Indentation is written lazily, at the first write after a newline, so addIndent and
			// removeIndent between lines affect the next line.
			if(_newline) {
				// write indentation at the beginning of line
				writeIndent();
				_newline = false;
			}
			// Encodes with the platform default charset, so non-ASCII text depends on the host
			// settings.
			_output.write(com.ms.vjsharp.lang.StringImpl.getBytes(iStr));
		}

		/**
		 * new line
		 */
		private void newline()
		{
			_output.write('\n');
			_newline = true;
		}

		/**
		 * write an expression followed by a newline
		 */
		public virtual void writeln(string iStr)
		{
			write(iStr);
			newline();
		}

		/**
		 * write a comment
		 */
		public virtual void writeComment(string iMessage)
		{
			write(CATScriptInterpretor.COMMENT_LINE_TAG);
			write(" ");
			write(iMessage);
			newline();
		}

		public virtual void writeFunction(string functionName, object[] iArgs)
		{
			write(serializeFunction(functionName, iArgs));
			write(";");
			newline();
		}

		public virtual string serializeFunction(string functionName, object[] iArgs)
		{
			java.lang.StringBuffer strBuf = new java.lang.StringBuffer();
			strBuf.append(functionName);

			strBuf.append('(');
			if(iArgs != null) {
				for(int i=0;i<iArgs.Length;i++) {
					if(i>0)
						strBuf.append(", ");
					strBuf.append(serializeObj(iArgs[i]));
				}
			}
			strBuf.append(")");
			return strBuf.ToString();
		}

		/**
		 * @return an array of two elements: package name and class name
		 */
		private static string[] getPackageAndName(java.lang.Class iClass)
		{
			string fullName = iClass.getName();
			int idx = fullName.LastIndexOf('.');
			// idx>0 leaves a name with no dot, or a leading dot only, without a package.
			if(idx>0) {
				return new string[] { fullName.Substring(0, idx), fullName.Substring(idx+1) };
			}
			return new string[] { null, fullName };
		}

		public static string serialize(string iVal)
		{
			if(iVal == null)
				return "null";
			// A null string becomes the bare word null, unlike encode, which returns an empty
			// string for null.
			return '"' + encodeString(iVal) + '"';
		}

		public static string encodeString(string iStr)
		{
			return encode(_specialChar, _stringEncoderTab, iStr);
		}

		public static string decodeString(string iStr)
		{
			return decode(_specialChar, _stringEncoderTab, iStr);
		}

		/**
		 * encodes a string, allows transmission of very special chars
		 */
		public static string encode(char iSpecialChar, char[][] iEncoderTab, string iStr)
		{
			if(iStr == null)
				return "";
			int nChars = iStr.Length;
			char[] chars = new char[nChars];
			iStr.CopyTo(0, chars, 0, nChars);
			java.lang.StringBuffer newStr = new java.lang.StringBuffer(chars.Length);
			for(int i=0;i<chars.Length;i++) {
				bool ok = false;
				for(int j=0;j<iEncoderTab.Length;j++) {
					if(chars[i] == iEncoderTab[j][0]) {
						newStr.append(iSpecialChar);
						newStr.append(iEncoderTab[j][1]);
						ok = true;
						break;
					}
				}
				if(!ok)
					newStr.append(chars[i]);
			}
			return newStr.ToString();
		}

		/**
		 * decodes a string
		 */
		public static string decode(char iSpecialChar, char[][] iEncoderTab, string iStr)
		{
			if(iStr == null)
				return "";
			int nChars = iStr.Length;
			char[] chars = new char[nChars];
			iStr.CopyTo(0, chars, 0, nChars);
			java.lang.StringBuffer newStr = new java.lang.StringBuffer(chars.Length);
			for(int i=0;i<chars.Length;i++) {
				if(chars[i] == iSpecialChar && i+1 < chars.Length) {
					// A special char at the end of the string is kept as it is.
					i++;
					bool ok = false;
					for(int j=0;j<iEncoderTab.Length;j++) {
						if(chars[i] == iEncoderTab[j][1]) {
							newStr.append(iEncoderTab[j][0]);
							ok = true;
							break;
						}
					}
					// An unknown code char is kept and the special char before it is dropped.
					if(!ok)
						newStr.append(chars[i]);
				}
				else
					newStr.append(chars[i]);
			}
			return newStr.ToString();
		}
	}
}
