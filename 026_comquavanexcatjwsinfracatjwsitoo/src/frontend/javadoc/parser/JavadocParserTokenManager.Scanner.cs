namespace com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser
{
    using Token = com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.JavaToken;
    using TokenMgrError = com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.JavaTokenMgrError;

    /// <summary>
    /// The scanning half of the comment token manager. The literal tokens ("\n", "*", "*/", the
    /// tags) are matched by the string-literal automaton of the other half; the NFA methods here
    /// match the remaining tokens by hand from the characters of the current token:
    /// DEFAULT: blanks (kind 1, skipped), "\r" (kind 2, skipped; "\r\n" is an EOL), "\n" (EOL),
    /// "/**" followed by more '*' (DOCSTART), "@GUID" (GUID_TAG), '@' + letters/digits (OTHER_TAG), and any other run of
    /// non-blank characters without '*' not starting with '@' (WORD).
    /// GUIDSTATE: blanks (skipped) and a GUID, hex digits in 8-4-4-4-12 groups, optionally in braces.
    /// A start state of -1 means the literal automaton found no longer token to continue.
    /// </summary>
    public partial class JavadocParserTokenManager
    {
        private const int NOMATCH = System.Int32.MaxValue;

        private static bool isBlank(char c) => c == ' ' || c == '\t' || c == '\f';
        private static bool isSpace(char c) => isBlank(c) || c == '\r' || c == '\n';
        private static bool isTagChar(char c) => char.IsLetterOrDigit(c) || c == '_';
        private static bool isHex(char c) => (c >= '0' && c <= '9') || (c >= 'a' && c <= 'f') || (c >= 'A' && c <= 'F');

        /// <summary>Kind matched by the whole of <paramref name="s"/>, or NOMATCH; -2 when no longer text can match either.</summary>
        private static int kindOf0(string s)
        {
            char c = s[0];
            if (isBlank(c))
            {
                foreach (char x in s) if (!isBlank(x)) return -2;
                return 1;
            }
            if (c == '\r') return s == "\r" ? 2 : s == "\r\n" ? 4 : -2;
            if (c == '\n') return s.Length == 1 ? 4 : -2;
            if (c == '@')
            {
                for (int i = 1; i < s.Length; i++) if (!isTagChar(s[i])) return -2;
                return s == "@GUID" ? 13 : 14;
            }
            if (s == "/*") return NOMATCH;
            if (c == '/' && s.Length >= 3 && s.StartsWith("/**"))
            {
                for (int i = 3; i < s.Length; i++) if (s[i] != '*') return -2;
                return 6;
            }
            if (c == '*') return -2;
            return wordOrNot(s);
        }

        private static int wordOrNot(string s)
        {
            foreach (char x in s) if (isSpace(x) || x == '*') return -2;
            return 15;
        }

        private static int kindOf1(string s)
        {
            char c = s[0];
            if (isSpace(c))
            {
                foreach (char x in s) if (!isSpace(x)) return -2;
                return 1;
            }
            string g = s.StartsWith("{") ? s.Substring(1) : s;
            int[] groups = { 8, 4, 4, 4, 12 };
            int gi = 0, n = 0, i = 0;
            for (; i < g.Length; i++)
            {
                char x = g[i];
                if (gi == 5) return (x == '}' && s.StartsWith("{") && i == g.Length - 1) ? 18 : -2;
                if (isHex(x) && n < groups[gi]) { n++; if (n == groups[gi] && gi == 4) gi = 5; continue; }
                if (x == '-' && n == groups[gi] && gi < 4) { gi++; n = 0; continue; }
                return -2;
            }
            return (gi == 5 && !s.StartsWith("{")) ? 18 : NOMATCH;
        }

        private int jjMoveNfa(int startState, int curPos, System.Func<string, int> kindOf)
        {
            if (startState == -1)
                return curPos + 1;
            // The characters of the token so far, the current character included.
            string text = input_stream.GetImage();
            for (;;)
            {
                int kind = kindOf(text);
                if (kind == -2)
                    return curPos + 1;
                if (kind != NOMATCH && (jjmatchedKind == NOMATCH || curPos > jjmatchedPos || (curPos == jjmatchedPos && kind < jjmatchedKind)))
                {
                    jjmatchedKind = kind;
                    jjmatchedPos = curPos;
                }
                try
                {
                    curChar = input_stream.readChar();
                }
                catch (global::java.io.IOException)
                {
                    return curPos + 1;
                }
                text += curChar;
                curPos++;
            }
        }

        private int jjMoveNfa_0(int startState, int curPos) => jjMoveNfa(startState, curPos, kindOf0);

        private int jjMoveNfa_1(int startState, int curPos) => jjMoveNfa(startState, curPos, kindOf1);

        /// <summary>The next token of the comment; skipped kinds are passed over.</summary>
        public virtual Token getNextToken()
        {
            int curPos = 0;
            for (;;)
            {
                try
                {
                    curChar = input_stream.BeginToken();
                }
                catch (global::java.io.IOException)
                {
                    jjmatchedKind = 0;
                    Token eof = jjFillToken();
                    return eof;
                }
                jjmatchedKind = NOMATCH;
                jjmatchedPos = 0;
                curPos = curLexState == 0 ? jjMoveStringLiteralDfa0_0() : jjMoveStringLiteralDfa0_1();
                if (jjmatchedKind != NOMATCH)
                {
                    if (jjmatchedPos + 1 < curPos)
                        input_stream.backup(curPos - jjmatchedPos - 1);
                    bool isToken = (jjtoToken[jjmatchedKind >> 6] & (1L << (jjmatchedKind & 63))) != 0L;
                    Token matchedToken = isToken ? jjFillToken() : null;
                    if (jjnewLexState[jjmatchedKind] != -1)
                        curLexState = jjnewLexState[jjmatchedKind];
                    if (isToken)
                        return matchedToken;
                    continue;
                }
                int errorLine = input_stream.getEndLine();
                int errorColumn = input_stream.getEndColumn();
                string errorAfter = curPos <= 1 ? "" : input_stream.GetImage();
                throw new TokenMgrError(false, curLexState, errorLine, errorColumn, errorAfter, curChar, TokenMgrError.LEXICAL_ERROR);
            }
        }
    }
}
