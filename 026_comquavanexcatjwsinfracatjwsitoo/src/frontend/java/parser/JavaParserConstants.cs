using System;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser
{
	
	using global::java.lang;
	
	/// <summary>** Constants used commonly by the token manager and the parser. */
	
	public interface JavaParserConstants
	{
		
		// Lexical token manager specific
		const int EOF = 0; // <EOF>
		
		// Parser specific
		const int SINGLE_LINE_COMMENT = 9;
		/// <summary>
		/// Comment kinds are ordered single-line, formal, multi-line; code treating kind 10 as a
		/// Javadoc comment depends on these values.
		/// </summary>
		const int FORMAL_COMMENT = 10;
		const int MULTI_LINE_COMMENT = 11;
		/// <summary>
		/// Keyword kinds run from 13 to 62 in alphabetical order; the values must stay in step with
		/// the token manager and the tokenImage table below.
		/// </summary>
		const int ABSTRACT = 13; // "abstract"
		const int BOOLEAN = 14; // "boolean"
		const int BREAK = 15; // "break"
		const int BYTE = 16; // "byte"
		const int CASE = 17; // "case"
		const int CATCH = 18; // "catch"
		const int CHAR = 19; // "char"
		const int CLASS = 20; // "class"
		const int CONST = 21; // "const"
		const int CONTINUE = 22; // "continue"
		/// <summary>
		/// The leading underscore keeps this token kind distinct from the DEFAULT lexical state
		/// constant, which has the value 0.
		/// </summary>
		const int _DEFAULT = 23; // "default"
		const int DO = 24; // "do"
		const int DOUBLE = 25; // "double"
		const int ELSE = 26; // "else"
		const int EXTENDS = 27; // "extends"
		const int FALSE = 28; // "false"
		const int FINAL = 29; // "final"
		const int FINALLY = 30; // "finally"
		const int FLOAT = 31; // "float"
		const int FOR = 32; // "for"
		const int GOTO = 33; // "goto"
		const int IF = 34; // "if"
		const int IMPLEMENTS = 35; // "implements"
		const int IMPORT = 36; // "import"
		const int INSTANCEOF = 37; // "instanceof"
		const int INT = 38; // "int"
		const int INTERFACE = 39; // "interface"
		const int LONG = 40; // "long"
		const int NATIVE = 41; // "native"
		const int NEW = 42; // "new"
		const int NULL = 43; // "null"
		const int PACKAGE = 44; // "package"
		const int PRIVATE = 45; // "private"
		const int PROTECTED = 46; // "protected"
		const int PUBLIC = 47; // "public"
		const int RETURN = 48; // "return"
		const int SHORT = 49; // "short"
		const int STATIC = 50; // "static"
		const int SUPER = 51; // "super"
		const int SWITCH = 52; // "switch"
		const int SYNCHRONIZED = 53; // "synchronized"
		const int THIS = 54; // "this"
		const int THROW = 55; // "throw"
		const int THROWS = 56; // "throws"
		const int TRANSIENT = 57; // "transient"
		const int TRUE = 58; // "true"
		const int TRY = 59; // "try"
		const int VOID = 60; // "void"
		const int VOLATILE = 61; // "volatile"
		const int WHILE = 62; // "while"
		/// <summary>
		/// Literal and helper kinds follow the keywords; LETTER, DIGIT, EXPONENT and the decimal,
		/// hex and octal sub-forms are internal parts of larger tokens.
		/// </summary>
		const int INTEGER_LITERAL = 63; // <INTEGER_LITERAL>
		const int DECIMAL_LITERAL = 64; // <DECIMAL_LITERAL>
		const int HEX_LITERAL = 65; // <HEX_LITERAL>
		const int OCTAL_LITERAL = 66; // <OCTAL_LITERAL>
		const int FLOATING_POINT_LITERAL = 67; // <FLOATING_POINT_LITERAL>
		const int EXPONENT = 68; // <EXPONENT>
		const int CHARACTER_LITERAL = 69; // <CHARACTER_LITERAL>
		const int STRING_LITERAL = 70; // <STRING_LITERAL>
		const int IDENTIFIER = 71; // <IDENTIFIER>
		const int LETTER = 72; // <LETTER>
		const int DIGIT = 73; // <DIGIT>
		/// <summary>
		/// Separator and operator kinds from 74 onward must keep their order, because tokenImage is
		/// indexed by kind.
		/// </summary>
		const int LPAREN = 74; // "("
		const int RPAREN = 75; // ")"
		const int LBRACE = 76; // "{"
		const int RBRACE = 77; // "}"
		const int LBRACKET = 78; // "["
		const int RBRACKET = 79; // "]"
		const int SEMICOLON = 80; // ";"
		const int COMMA = 81; // ","
		const int DOT = 82; // "."
		const int ASSIGN = 83; // "="
		const int GT = 84; // ">"
		const int LT = 85; // "<"
		const int BANG = 86; // "!"
		const int TILDE = 87; // "~"
		const int HOOK = 88; // "?"
		const int COLON = 89; // ":"
		const int EQ = 90; // "=="
		const int LE = 91; // "<="
		const int GE = 92; // ">="
		const int NE = 93; // "!="
		const int SC_OR = 94; // "||"
		const int SC_AND = 95; // "&&"
		const int INCR = 96; // "++"
		const int DECR = 97; // "--"
		const int PLUS = 98; // "+"
		const int MINUS = 99; // "-"
		const int STAR = 100; // "*"
		const int SLASH = 101; // "/"
		const int BIT_AND = 102; // "&"
		const int BIT_OR = 103; // "|"
		const int XOR = 104; // "^"
		const int REM = 105; // "%"
		const int LSHIFT = 106; // "<<"
		const int RSIGNEDSHIFT = 107; // ">>"
		const int RUNSIGNEDSHIFT = 108; // ">>>"
		const int PLUSASSIGN = 109; // "+="
		const int MINUSASSIGN = 110; // "-="
		const int STARASSIGN = 111; // "*="
		const int SLASHASSIGN = 112; // "/="
		const int ANDASSIGN = 113; // "&="
		const int ORASSIGN = 114; // "|="
		const int XORASSIGN = 115; // "^="
		const int REMASSIGN = 116; // "%="
		const int LSHIFTASSIGN = 117; // "<<="
		const int RSIGNEDSHIFTASSIGN = 118; // ">>="
		/// <summary>
		/// The highest kind number, 119, fixes the size the tokenImage table must cover.
		/// </summary>
		const int RUNSIGNEDSHIFTASSIGN = 119; // ">>>="
		
		// Lexical states
		const int DEFAULT = 0;
		/// <summary>
		/// Lexical states are numbered separately from token kinds, so state 1 and kind 1 are
		/// unrelated.
		/// </summary>
		const int IN_SINGLE_LINE_COMMENT = 1;
		const int IN_FORMAL_COMMENT = 2;
		/// <summary>
		/// Each comment form has its own lexical state so its end marker is matched only inside
		/// that comment.
		/// </summary>
		const int IN_MULTI_LINE_COMMENT = 3;
		
		/// <summary>* Literal token values. */
		static readonly System.String[] tokenImage = new System.String[]{"<EOF>", "\" \"", "\"\\t\"", "\"\\n\"", "\"\\r\"", "<token of kind 5>", "<token of kind 6>", "\"\\n\"", "<SINGLE_LINE_COMMENT>", "\"*/\"", "<FORMAL_COMMENT>", "\"*/\"", "<MULTI_LINE_COMMENT>", "\"abstract\"", "\"boolean\"", "\"break\"", "\"byte\"", "\"case\"", "\"catch\"", "\"char\"", "\"class\"", "\"const\"", "\"continue\"", "\"default\"", "\"do\"", "\"double\"", "\"else\"", "\"extends\"", "\"false\"", "\"final\"", "\"finally\"", "\"float\"", "\"for\"", "\"goto\"", "\"if\"", "\"implements\"", "\"import\"", "\"instanceof\"", "\"int\"", "\"interface\"", "\"long\"", "\"native\"", "\"new\"", "\"null\"", "\"package\"", "\"private\"", "\"protected\"", "\"public\"", "\"return\"", "\"short\"", "\"static\"", "\"super\"", "\"switch\"", "\"synchronized\"", "\"this\"", "\"throw\"", "\"throws\"", "\"transient\"", "\"true\"", "\"try\"", "\"void\"", "\"volatile\"", "\"while\"", "<INTEGER_LITERAL>", "<DECIMAL_LITERAL>", "<HEX_LITERAL>", "<OCTAL_LITERAL>", "<FLOATING_POINT_LITERAL>", "<EXPONENT>", "<CHARACTER_LITERAL>", "<STRING_LITERAL>", "<IDENTIFIER>", "<LETTER>", "<DIGIT>", "\"(\"", "\")\"", "\"{\"", "\"}\"", "\"[\"", "\"]\"", "\";\"", "\",\"", "\".\"", "\"=\"", "\">\"", "\"<\"", "\"!\"", "\"~\"", "\"?\"", "\":\"", "\"==\"", "\"<=\"", "\">=\"", "\"!=\"", "\"||\"", "\"&&\"", "\"++\"", "\"--\"", "\"+\"", "\"-\"", "\"*\"", "\"/\"", "\"&\"", "\"|\"", "\"^\"", "\"%\"", "\"<<\"", "\">>\"", "\">>>\"", "\"+=\"", "\"-=\"", "\"*=\"", "\"/=\"", "\"&=\"", "\"|=\"", "\"^=\"", "\"%=\"", "\"<<=\"", "\">>=\"", "\">>>=\""};
	}
}
