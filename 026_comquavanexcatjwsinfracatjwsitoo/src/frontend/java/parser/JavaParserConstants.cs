/*
 * Shared token-kind and lexical-state numbers for the Java parser and its token manager. The
 * interface is empty, and every constant lives in JavaParserConstants_Fields. A JavaToken's kind
 * field holds one of these kind values. tokenImage maps a kind to printable text by index:
 * tokenImage[ABSTRACT] is tokenImage[13], which is "\"abstract\"". Lexical states are numbered
 * separately from kinds, so equal values in the two groups mean unrelated things.
 */
using java.lang;
using System;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser
{
	
	
	/// <summary>** Constants used commonly by the token manager and the parser. */
	
	public interface JavaParserConstants
	{
		
		// Lexical token manager specific
		
	}
	/// <summary>
	/// Constants are grouped by range: keywords 13 to 62, literal and identifier kinds 63 to 73,
	/// separators 74 to 82, and operators 83 to 119. Code that tests for "any keyword" or "any
	/// operator" by range depends on these groups staying contiguous.
	/// </summary>
	public class JavaParserConstants_Fields
	{
		/// <summary>
		/// Kind 0 marks the end of input. It shares its value with the lexical state DEFAULT below,
		/// but the two are compared in different places.
		/// </summary>
		public const int EOF = 0; // <EOF>
		
		// Parser specific
		public const int SINGLE_LINE_COMMENT = 9;
		/// <summary>
		/// Formal and multi-line comments get separate kinds, so code that reads comments can tell
		/// a formal comment apart from an ordinary block comment.
		/// </summary>
		public const int FORMAL_COMMENT = 10;
		public const int MULTI_LINE_COMMENT = 11;
		/// <summary>
		/// Keywords run in alphabetical order from ABSTRACT (13) to WHILE (62), which is 50 kinds.
		/// Adding one in the middle shifts every later number and every matching tokenImage entry.
		/// </summary>
		public const int ABSTRACT = 13; // "abstract"
		public const int BOOLEAN = 14; // "boolean"
		public const int BREAK = 15; // "break"
		public const int BYTE = 16; // "byte"
		public const int CASE = 17; // "case"
		public const int CATCH = 18; // "catch"
		public const int CHAR = 19; // "char"
		public const int CLASS = 20; // "class"
		public const int CONST = 21; // "const"
		public const int CONTINUE = 22; // "continue"
		/// <summary>
		/// The leading underscore keeps this keyword kind (23) apart from the lexical state named
		/// DEFAULT, which is 0. Using the wrong one compares against an unrelated number.
		/// </summary>
		public const int _DEFAULT = 23; // "default"
		public const int DO = 24; // "do"
		public const int DOUBLE = 25; // "double"
		public const int ELSE = 26; // "else"
		public const int EXTENDS = 27; // "extends"
		public const int FALSE = 28; // "false"
		public const int FINAL = 29; // "final"
		public const int FINALLY = 30; // "finally"
		public const int FLOAT = 31; // "float"
		public const int FOR = 32; // "for"
		public const int GOTO = 33; // "goto"
		public const int IF = 34; // "if"
		public const int IMPLEMENTS = 35; // "implements"
		public const int IMPORT = 36; // "import"
		public const int INSTANCEOF = 37; // "instanceof"
		public const int INT = 38; // "int"
		public const int INTERFACE = 39; // "interface"
		public const int LONG = 40; // "long"
		public const int NATIVE = 41; // "native"
		public const int NEW = 42; // "new"
		public const int NULL = 43; // "null"
		public const int PACKAGE = 44; // "package"
		public const int PRIVATE = 45; // "private"
		public const int PROTECTED = 46; // "protected"
		public const int PUBLIC = 47; // "public"
		public const int RETURN = 48; // "return"
		public const int SHORT = 49; // "short"
		public const int STATIC = 50; // "static"
		public const int SUPER = 51; // "super"
		public const int SWITCH = 52; // "switch"
		public const int SYNCHRONIZED = 53; // "synchronized"
		public const int THIS = 54; // "this"
		public const int THROW = 55; // "throw"
		public const int THROWS = 56; // "throws"
		public const int TRANSIENT = 57; // "transient"
		public const int TRUE = 58; // "true"
		public const int TRY = 59; // "try"
		public const int VOID = 60; // "void"
		public const int VOLATILE = 61; // "volatile"
		public const int WHILE = 62; // "while"
		/// <summary>
		/// Kinds 63 to 73 stand for token patterns, not fixed spellings, so their tokenImage
		/// entries are names in angle brackets rather than quoted text.
		/// </summary>
		public const int INTEGER_LITERAL = 63; // <INTEGER_LITERAL>
		public const int DECIMAL_LITERAL = 64; // <DECIMAL_LITERAL>
		public const int HEX_LITERAL = 65; // <HEX_LITERAL>
		public const int OCTAL_LITERAL = 66; // <OCTAL_LITERAL>
		public const int FLOATING_POINT_LITERAL = 67; // <FLOATING_POINT_LITERAL>
		public const int EXPONENT = 68; // <EXPONENT>
		public const int CHARACTER_LITERAL = 69; // <CHARACTER_LITERAL>
		public const int STRING_LITERAL = 70; // <STRING_LITERAL>
		public const int IDENTIFIER = 71; // <IDENTIFIER>
		public const int LETTER = 72; // <LETTER>
		public const int DIGIT = 73; // <DIGIT>
		/// <summary>
		/// Separators take kinds 74 to 82, in the order ( ) { } [ ] ; , .
		/// </summary>
		public const int LPAREN = 74; // "("
		public const int RPAREN = 75; // ")"
		public const int LBRACE = 76; // "{"
		public const int RBRACE = 77; // "}"
		public const int LBRACKET = 78; // "["
		public const int RBRACKET = 79; // "]"
		public const int SEMICOLON = 80; // ";"
		public const int COMMA = 81; // ","
		public const int DOT = 82; // "."
		/// <summary>
		/// Operators run from ASSIGN (83) to RUNSIGNEDSHIFTASSIGN (119). Multi-character forms such
		/// as "&gt;&gt;&gt;=" have their own kinds, separate from their prefixes "&gt;", "&gt;&gt;"
		/// and "&gt;&gt;&gt;".
		/// </summary>
		public const int ASSIGN = 83; // "="
		public const int GT = 84; // ">"
		public const int LT = 85; // "<"
		public const int BANG = 86; // "!"
		public const int TILDE = 87; // "~"
		public const int HOOK = 88; // "?"
		public const int COLON = 89; // ":"
		public const int EQ = 90; // "=="
		public const int LE = 91; // "<="
		public const int GE = 92; // ">="
		public const int NE = 93; // "!="
		public const int SC_OR = 94; // "||"
		public const int SC_AND = 95; // "&&"
		public const int INCR = 96; // "++"
		public const int DECR = 97; // "--"
		public const int PLUS = 98; // "+"
		public const int MINUS = 99; // "-"
		public const int STAR = 100; // "*"
		public const int SLASH = 101; // "/"
		public const int BIT_AND = 102; // "&"
		public const int BIT_OR = 103; // "|"
		public const int XOR = 104; // "^"
		public const int REM = 105; // "%"
		public const int LSHIFT = 106; // "<<"
		public const int RSIGNEDSHIFT = 107; // ">>"
		public const int RUNSIGNEDSHIFT = 108; // ">>>"
		public const int PLUSASSIGN = 109; // "+="
		public const int MINUSASSIGN = 110; // "-="
		public const int STARASSIGN = 111; // "*="
		public const int SLASHASSIGN = 112; // "/="
		public const int ANDASSIGN = 113; // "&="
		public const int ORASSIGN = 114; // "|="
		public const int XORASSIGN = 115; // "^="
		public const int REMASSIGN = 116; // "%="
		public const int LSHIFTASSIGN = 117; // "<<="
		public const int RSIGNEDSHIFTASSIGN = 118; // ">>="
		/// <summary>
		/// This is the highest kind, so tokenImage holds 120 entries, for indices 0 to 119. A new
		/// kind needs a matching entry at the same index.
		/// </summary>
		public const int RUNSIGNEDSHIFTASSIGN = 119; // ">>>="
		
		// Lexical states
		public const int DEFAULT = 0;
		/// <summary>
		/// Lexical states 1 to 3 are the comment states, next to DEFAULT (0). A state number
		/// outside the token manager's valid states is what JavaTokenMgrError's
		/// INVALID_LEXICAL_STATE code describes.
		/// </summary>
		public const int IN_SINGLE_LINE_COMMENT = 1;
		public const int IN_FORMAL_COMMENT = 2;
		public const int IN_MULTI_LINE_COMMENT = 3;
		/// <summary>* Literal token values. */
		public static readonly System.String[] tokenImage = new System.String[]{"<EOF>", "\" \"", "\"\\t\"", "\"\\n\"", "\"\\r\"", "<token of kind 5>", "<token of kind 6>", "\"\\n\"", "<SINGLE_LINE_COMMENT>", "\"*/\"", "<FORMAL_COMMENT>", "\"*/\"", "<MULTI_LINE_COMMENT>", "\"abstract\"", "\"boolean\"", "\"break\"", "\"byte\"", "\"case\"", "\"catch\"", "\"char\"", "\"class\"", "\"const\"", "\"continue\"", "\"default\"", "\"do\"", "\"double\"", "\"else\"", "\"extends\"", "\"false\"", "\"final\"", "\"finally\"", "\"float\"", "\"for\"", "\"goto\"", "\"if\"", "\"implements\"", "\"import\"", "\"instanceof\"", "\"int\"", "\"interface\"", "\"long\"", "\"native\"", "\"new\"", "\"null\"", "\"package\"", "\"private\"", "\"protected\"", "\"public\"", "\"return\"", "\"short\"", "\"static\"", "\"super\"", "\"switch\"", "\"synchronized\"", "\"this\"", "\"throw\"", "\"throws\"", "\"transient\"", "\"true\"", "\"try\"", "\"void\"", "\"volatile\"", "\"while\"", "<INTEGER_LITERAL>", "<DECIMAL_LITERAL>", "<HEX_LITERAL>", "<OCTAL_LITERAL>", "<FLOATING_POINT_LITERAL>", "<EXPONENT>", "<CHARACTER_LITERAL>", "<STRING_LITERAL>", "<IDENTIFIER>", "<LETTER>", "<DIGIT>", "\"(\"", "\")\"", "\"{\"", "\"}\"", "\"[\"", "\"]\"", "\";\"", "\",\"", "\".\"", "\"=\"", "\">\"", "\"<\"", "\"!\"", "\"~\"", "\"?\"", "\":\"", "\"==\"", "\"<=\"", "\">=\"", "\"!=\"", "\"||\"", "\"&&\"", "\"++\"", "\"--\"", "\"+\"", "\"-\"", "\"*\"", "\"/\"", "\"&\"", "\"|\"", "\"^\"", "\"%\"", "\"<<\"", "\">>\"", "\">>>\"", "\"+=\"", "\"-=\"", "\"*=\"", "\"/=\"", "\"&=\"", "\"|=\"", "\"^=\"", "\"%=\"", "\"<<=\"", "\">>=\"", "\">>>=\""};
	}
}
