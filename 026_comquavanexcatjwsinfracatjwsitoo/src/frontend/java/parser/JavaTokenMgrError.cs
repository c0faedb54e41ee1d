using java.lang;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser
{
	
	
	/// <summary>** Token Manager Error. */
	
	public class JavaTokenMgrError:global::java.lang.Error
	{
		
		/*
		* Ordinals for various reasons why an Error of this type can be thrown.
		*/
		
		/// <summary>* Lexical error occured. */
		public const int LEXICAL_ERROR = 0;
		
		/// <summary>* An attempt wass made to create a second instance of a static token manager. */
		public const int STATIC_LEXER_ERROR = 1;
		
		/// <summary>* Tried to change to an invalid lexical state. */
		public const int INVALID_LEXICAL_STATE = 2;
		
		/// <summary>* Detected (and bailed out of) an infinite loop in the token manager. */
		public const int LOOP_DETECTED = 3;
		
		/// <summary>* Indicates the reason why the exception is thrown. It will have
		/// one of the above 4 values.
		/// </summary>
		public int errorCode;
		
		/// <summary> Replaces unprintable characters by their espaced (or unicode escaped)
		/// equivalents in the given string
		/// </summary>
		public static System.String addEscapes(System.String /*@NonNull*/ str)
		{
			System.Text.StringBuilder retval = new System.Text.StringBuilder();
			char ch;
			for (int i = 0; i < SupportClass.StringSupport.Length(str); i++)
			{
				switch (SupportClass.StringSupport.CharAt(str, i))
				{
					
					// NUL characters are dropped entirely rather than escaped, so the escaped text
					// is shorter than the input when it contains them.
					case (char) (0): 
						continue;
					
					case '\b': 
						retval.Append("\\b");
						continue;
					
					case '\t': 
						retval.Append("\\t");
						continue;
					
					case '\n': 
						retval.Append("\\n");
						continue;
					
					case '\f': 
						retval.Append("\\f");
						continue;
					
					case '\r': 
						retval.Append("\\r");
						continue;
					
					case '\"': 
						retval.Append("\\\"");
						continue;
					
					case '\'': 
						retval.Append("\\\'");
						continue;
					
					case '\\': 
						retval.Append("\\\\");
						continue;
					
					default: 
						if ((ch = SupportClass.StringSupport.CharAt(str, i)) < 0x20 || ch > (char) (0x7e))
						{
							// Prefixing "0000" guarantees at least four digits before the last
							// four are taken, so 0x7 gives "00007" and then "0007".
							System.String s = "0000" + System.Convert.ToString(ch, 0x10);
                            // Keeps only the last four hex digits; a char never exceeds 0xFFFF, so
                            // nothing significant is cut off.
                            System.String substring = s.Substring(s.Length - 4, (s.Length) - (s.Length - 4));
							retval.Append("\\u" + substring);
						}
						else
						{
							retval.Append(ch);
						}
						
						continue;
					
				}
				
			}
			return retval.ToString();
		}
		
		/// <summary> Returns a detailed message for the Error when it is thrown by the
		/// token manager to indicate a lexical error.
		/// Parameters : 
		/// EOFSeen     : indicates if EOF caused the lexicl error
		/// curLexState : lexical state in which this error occured
		/// errorLine   : line number when the error occured
		/// errorColumn : column number when the error occured
		/// errorAfter  : prefix that was seen before this error occured
		/// curchar     : the offending character
		/// Note: You can customize the lexical error message by modifying this method.
		/// </summary>
		public static System.String LexicalError(bool EOFSeen, int lexState, int errorLine, int errorColumn, System.String errorAfter, char curChar)
		{
			// When EOF was seen the offending character is not reported, because no real character
			// was read; otherwise it is shown both escaped and as its numeric code.
			return ("Lexical error at line " + errorLine + ", column " + errorColumn + ".  Encountered: " + (EOFSeen?"<EOF> ":("\"" + addEscapes(SupportClass.StringSupport.ValueOf(curChar)) + "\"" + " (" + (int) curChar + "), ")) + "after : \"" + addEscapes(errorAfter) + "\"");
		}
		
		/*@ThrowsAll@{Returned=(1;java/lang/String);
		ReturnValue=super.getMessage();}@*/
		
		/// <summary> You can also modify the body of this method to customize your error messages.
		/// For example, cases like LOOP_DETECTED and INVALID_LEXICAL_STATE are not
		/// of end-users concern, so you can return something like : 
		/// 
		/// <i>"Internal Error : Please file a bug report .... "</i>
		/// 
		/// from this method for such cases in the release version of your parser.
		/// </summary>
		public override System.String getMessage()
		{
			return base.getMessage();
		}
		
		/*
		* Constructors of various flavors follow.
		*/
		
		/*@ThrowsAll@{Required=(0);}@*/
		
		public JavaTokenMgrError()
		{
		}

        /*@ThrowsAll@{Required=(2;String;int; java/lang/String;int);}@*/

        public JavaTokenMgrError(System.String message, int reason)
            : base(message)
        {
            // errorCode is expected to be one of the four reason constants above; the no-argument
            // constructor leaves it at 0, which reads as LEXICAL_ERROR.
            errorCode = reason;
        }

        /// <summary>
        /// lexState is passed through to LexicalError but does not appear in the resulting message.
        /// </summary>
        public JavaTokenMgrError(bool EOFSeen, int lexState, int errorLine, int errorColumn, System.String errorAfter, char curChar, int reason) : this(LexicalError(EOFSeen, lexState, errorLine, errorColumn, errorAfter, curChar), reason)
		{
		}
	}
}
