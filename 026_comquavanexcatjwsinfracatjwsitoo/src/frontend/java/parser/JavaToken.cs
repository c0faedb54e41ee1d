using java.lang;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser
{
	
	using System;
    
	/// <summary>** Describes the input token stream. */
	
	public class JavaToken
	{
		/// <summary> An integer that describes the kind of this token.  This numbering
		/// system is determined by JavaCCParser, and a table of these numbers is
		/// stored in the file ...Constants.java.
		/// </summary>
		public int kind;
		
		/// <summary>** The line number of the first character of this Token. */
		public int beginLine;
		/// <summary>** The column number of the first character of this Token. */
		public int beginColumn;
		/// <summary>** The line number of the last character of this Token. */
		public int endLine;
		/// <summary>** The column number of the last character of this Token. */
		public int endColumn;
		
		/// <summary>* The string image of the token.
		/// *
		/// </summary>
		public System.String image;
		
		/// <summary> A reference to the next regular (non-special) token from the input
		/// stream.  If this is the last token from the input stream, or if the
		/// token manager has not read tokens beyond this one, this field is
		/// set to null.  This is true only if this token is also a regular
		/// token.  Otherwise, see below for a description of the contents of
		/// this field.
		/// </summary>
		public JavaToken next;
		
		/// <summary> This field is used to access special tokens that occur prior to this
		/// token, but after the immediately preceding regular (non-special) token.
		/// If there are no such special tokens, this field is set to null.
		/// When there are more than one such special token, this field refers
		/// to the last of these special tokens, which in turn refers to the next
		/// previous special token through its specialToken field, and so on
		/// until the first special token (whose specialToken field is null).
		/// The next fields of special tokens refer to other special tokens that
		/// immediately follow it (without an intervening regular token).  If there
		/// is no such token, this field is null.
		/// </summary>
		public JavaToken specialToken;
		
		
		/// <summary> Returns the image.</summary>
		public override System.String ToString()
		{
			// Returns the raw image, which may be null if the token was created without one;
			// callers concatenating it into messages get "null" text rather than an exception.
			return image;
		}
		
		/// <summary> Returns a new Token object, by default. However, if you want, you
		/// can create and return subclass objects based on the value of ofKind.
		/// Simply add the cases to the switch for all those special cases.
		/// For example, if you have a subclass of Token called IDToken that
		/// you want to create if ofKind is ID, simlpy add something like :
		/// 
		/// case MyParserConstants.ID : return new IDToken();
		/// 
		/// to the following switch statement. Then you can cast matchedToken
		/// variable to the appropriate type and use it in your lexical actions.
		/// </summary>
		
		/*@ThrowsAll@{ParameterName=ofKind; Required=(1; int); Returned=(1; JavaToken);
		ReturnValue=newToken();}@*/
		
		public static JavaToken newToken(int ofKind)
		{
			// Every kind currently yields a plain JavaToken, so ofKind has no effect until a case
			// is added here; lexical actions that cast the result must match the subclass added
			// for that kind.
			switch (ofKind)
			{
				
				// The default branch must remain so that kinds without a dedicated subclass still
				// get a token instead of falling through with no return value.
				default:  return new JavaToken();
				
			}
		}
	}
}
