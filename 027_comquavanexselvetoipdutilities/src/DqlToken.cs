/*
 * Names the single characters used as DQL tokens; the interface is empty and the characters live
 * as char constants in DqlToken_Fields.
 */
namespace com.quavanex.selveto.ipdutilities
{
    public interface DqlToken
    {
    }

    public static class DqlToken_Fields
    {
        public const char DQL_ASSIGN = '=';
        public const char DQL_NOT = '!';
        public const char DQL_GREATER = '>';
        public const char DQL_LESS = '<';
        /// <summary>
        /// Escaped in source; the value is one backslash character.
        /// </summary>
        public const char DQL_BACKSLASH = '\\';
        public const char DQL_DOT = '.';
        public const char DQL_DOUBLEQUOTE = '"';
        public const char DQL_LPAREN = '(';
        public const char DQL_QUOTE = '\'';
        public const char DQL_RPAREN = ')';
    }
}
