using java.lang;
using System;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser
{
	
	
	/// <summary>** Constants used commonly by the token manager and the parser. */
	
	public interface JavadocParserConstants
	{
		
		// Lexical token manager specific
		
	}
	public class JavadocParserConstants_Fields
	{
		public const int EOF = 0; // <EOF>
		/// <summary>
		/// Kinds 1 to 3 have no named constant and appear only as generic entries in tokenImage.
		/// </summary>
		public const int EOL = 4; // "\n"
		public const int STAR = 5; // "*"
		public const int DOCSTART = 6; // "/**"
		public const int DOCEND = 7; // "*/"
		public const int PARAM_TAG = 8; // "@param"
		public const int REPLICA_TAG = 9; // "@replica"
		public const int RETURN_TAG = 10; // "@return"
		public const int THROWS_TAG = 11; // "@throws"
		public const int CAA_TAG = 12; // "@CAA2Level"
		public const int GUID_TAG = 13; // "@GUID"
		public const int OTHER_TAG = 14; // <OTHER_TAG>
		public const int WORD = 15; // <WORD>
		public const int HEXDIGIT = 16; // <HEXDIGIT>
		public const int HEXWORD = 17; // <HEXWORD>
		public const int GUID = 18; // <GUID>
		
		// Lexical states
		public const int DEFAULT = 0;
		/// <summary>
		/// A separate lexical state is used when reading a GUID value, so hex tokens are matched
		/// only there.
		/// </summary>
		public const int GUIDSTATE = 1;
		/// <summary>* Literal token values. */
		public static readonly System.String[] tokenImage = new System.String[]{"<EOF>", "<token of kind 1>", "<token of kind 2>", "<token of kind 3>", "\"\\n\"", "\"*\"", "\"/**\"", "\"*/\"", "\"@param\"", "\"@replica\"", "\"@return\"", "\"@throws\"", "\"@CAA2Level\"", "\"@GUID\"", "<OTHER_TAG>", "<WORD>", "<HEXDIGIT>", "<HEXWORD>", "<GUID>"};
	}
}
