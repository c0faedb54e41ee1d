using System;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser
{
	
	using global::java.lang;
	
	/// <summary>** Constants used commonly by the token manager and the parser. */
	
	public interface JavadocParserConstants
	{
		
		// Lexical token manager specific
		const int EOF = 0; // <EOF>
		/// <summary>
		/// Kinds 1 to 3 have no named constant and appear only as generic entries in tokenImage.
		/// </summary>
		const int EOL = 4; // "\n"
		const int STAR = 5; // "*"
		const int DOCSTART = 6; // "/**"
		const int DOCEND = 7; // "*/"
		const int PARAM_TAG = 8; // "@param"
		const int REPLICA_TAG = 9; // "@replica"
		const int RETURN_TAG = 10; // "@return"
		const int THROWS_TAG = 11; // "@throws"
		const int CAA_TAG = 12; // "@CAA2Level"
		const int GUID_TAG = 13; // "@GUID"
		const int OTHER_TAG = 14; // <OTHER_TAG>
		const int WORD = 15; // <WORD>
		const int HEXDIGIT = 16; // <HEXDIGIT>
		const int HEXWORD = 17; // <HEXWORD>
		const int GUID = 18; // <GUID>
		
		// Lexical states
		const int DEFAULT = 0;
		/// <summary>
		/// A separate lexical state is used when reading a GUID value, so hex tokens are matched
		/// only there.
		/// </summary>
		const int GUIDSTATE = 1;
		
		/// <summary>* Literal token values. */
		static readonly System.String[] tokenImage = new System.String[]{"<EOF>", "<token of kind 1>", "<token of kind 2>", "<token of kind 3>", "\"\\n\"", "\"*\"", "\"/**\"", "\"*/\"", "\"@param\"", "\"@replica\"", "\"@return\"", "\"@throws\"", "\"@CAA2Level\"", "\"@GUID\"", "<OTHER_TAG>", "<WORD>", "<HEXDIGIT>", "<HEXWORD>", "<GUID>"};
	}
}
