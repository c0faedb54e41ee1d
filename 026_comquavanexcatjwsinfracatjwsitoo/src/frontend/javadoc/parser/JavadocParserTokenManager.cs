#pragma warning disable 108
#pragma warning disable 114
#pragma warning disable 219

using System;
using com.ms.vjsharp.lang;
using System.Runtime.CompilerServices;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser{
    using Token = com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.JavaToken;
    using TokenMgrError = com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.JavaTokenMgrError;
    [com.ms.vjsharp.cor.JavaInterfaces("1;com/quavanex/catjwsinfra/catjwsitools/frontend/javadoc/parser/JavadocParserConstants;")]
    public partial class JavadocParserTokenManager : JavadocParserConstants
    {
        /// <summary>
        /// Replaces the stream that the constructor set to standard output; the value is stored as
        /// given, including null.
        /// </summary>
        virtual public void  setDebugStream(global::java.io.PrintStream ds)
        {
            debugStream = ds;
        }
        /// <summary>
        /// Entry point for lexical state 1 (GUIDSTATE). No literal images are tried there, so
        /// scanning starts directly in jjMoveNfa_1 from start state 39 at position 0.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjMoveStringLiteralDfa0_1()
        {
            return jjMoveNfa_1(39, 0);
        }
        /// <summary>
        /// Appends an NFA state to jjstateSet at most once per round. jjrounds[state] holds the
        /// round in which the state was last added. With jjround 5, adding state 3 twice stores it
        /// once and raises jjnewStateCnt once.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private void  jjCheckNAdd(int state)
        {
                if (jjrounds[state] == jjround)
                    return ;
                jjstateSet[jjnewStateCnt++] = state;
                jjrounds[state] = jjround;
        }
        /// <summary>
        /// Copies jjnextStates[start] through jjnextStates[end], both inclusive, onto jjstateSet
        /// without the round check, so duplicates can occur. With start=3 and end=5 it appends
        /// entries 3, 4 and 5. The body runs before the test, so start == end still adds one state.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private void  jjAddStates(int start, int end)
        {
                do 
                {
                    jjstateSet[jjnewStateCnt++] = jjnextStates[start];
                }
                while (start++ != end);
        }
        /// <summary>
        /// Round-checked add of two states, in the given order.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private void  jjCheckNAddTwoStates(int state1, int state2)
        {
                jjCheckNAdd(state1);
                jjCheckNAdd(state2);
        }
        /// <summary>
        /// Round-checked counterpart of jjAddStates over the same inclusive range of jjnextStates.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private void  jjCheckNAddStates(int start, int end)
        {
                do 
                {
                    jjCheckNAdd(jjnextStates[start]);
                }
                while (start++ != end);
        }
        /// <summary>
        /// Adds the pair jjnextStates[start] and jjnextStates[start + 1], each through the round
        /// check.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private void  jjCheckNAddStates(int start)
        {
                jjCheckNAdd(jjnextStates[start]);
                jjCheckNAdd(jjnextStates[start + 1]);
        }

        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjbitVec0;
        /// <summary>
        /// Flat table of NFA state numbers read by jjAddStates and both jjCheckNAddStates
        /// overloads; callers pass index ranges into it, not states.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly int[] jjnextStates;
        public static readonly System.String[] jjstrLiteralImages = new System.String[]{"", null, null, null, "\n", "*", null, "*/", "@param", "@replica", "@return", "@throws", "@CAA2Level", "@GUID", null, null, null, null, null};
        /// <summary>
        /// Names of lexical states by number; its two entries match the 0 and 1 that SwitchTo
        /// accepts.
        /// </summary>
        public static readonly System.String[] lexStateNames = new System.String[]{"DEFAULT", "GUIDSTATE"};
        public static readonly int[] jjnewLexState = new int[]{-1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1, -1, 1, -1, -1, -1, -1, 0};
        /// <summary>
        /// One bit per token kind: 0x4fff1 sets kinds 0, 4 through 15, and 18.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjtoToken = new long[]{0x4fff1L};
        /// <summary>
        /// Mask of kinds 1, 2 and 3; kind 2 is the carriage return matched in
        /// jjMoveStringLiteralDfa0_0.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjtoSkip = new long[]{0xeL};

        /// <summary>
        /// Called when the literal chain stops after pos + 1 characters, with active0 still listing
        /// candidate literals; it picks the NFA start state for the rest of the scan. While any tag
        /// in bits 8 to 12 (mask 7936) is only partly read, the prefix is recorded as kind 14
        /// ending at pos, and 56 is returned. A tag whose length is exactly pos + 1 returns 56
        /// without touching jjmatchedKind. -1 means there is no start state.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjStopStringLiteralDfa_0(int pos, long active0)
        {
                switch (pos)
                {
                    case 0: 
                            // Bit 4 is kind 2, the carriage return; its NFA continues from state
                            // 1, as in jjMoveStringLiteralDfa0_0.
                            if ((active0 & 4L) != 0L)
                                return 1;
                            if ((active0 & 7936L) != 0L)
                            {
                                jjmatchedKind = 14;
                                return 50;
                            }
                            return -1;
                    
                    case 1: 
                            if ((active0 & 7936L) != 0L)
                            {
                                jjmatchedKind = 14;
                                jjmatchedPos = 1;
                                return 56;
                            }
                            return -1;
                    
                    case 2: 
                            if ((active0 & 7936L) != 0L)
                            {
                                jjmatchedKind = 14;
                                jjmatchedPos = 2;
                                return 56;
                            }
                            return -1;
                    
                    case 3: 
                            if ((active0 & 7936L) != 0L)
                            {
                                jjmatchedKind = 14;
                                jjmatchedPos = 3;
                                return 56;
                            }
                            return -1;
                    
                    case 4: 
                            if ((active0 & 7936L) != 0L)
                            {
                                jjmatchedKind = 14;
                                jjmatchedPos = 4;
                                return 56;
                            }
                            return -1;
                    
                    case 5: 
                            // At position 5 "@param" (bit 256) is complete, so it leaves the
                            // kind-14 mask; 7680 keeps bits 9 to 12.
                            if ((active0 & 7680L) != 0L)
                            {
                                jjmatchedKind = 14;
                                jjmatchedPos = 5;
                                return 56;
                            }
                            if ((active0 & 256L) != 0L)
                                return 56;
                            return -1;
                    
                    case 6: 
                            if ((active0 & 3072L) != 0L)
                                return 56;
                            if ((active0 & 4608L) != 0L)
                            {
                                jjmatchedKind = 14;
                                jjmatchedPos = 6;
                                return 56;
                            }
                            return -1;
                    
                    case 7: 
                            if ((active0 & 512L) != 0L)
                                return 56;
                            if ((active0 & 4096L) != 0L)
                            {
                                jjmatchedKind = 14;
                                jjmatchedPos = 7;
                                return 56;
                            }
                            return -1;
                    
                    case 8: 
                            if ((active0 & 4096L) != 0L)
                            {
                                jjmatchedKind = 14;
                                jjmatchedPos = 8;
                                return 56;
                            }
                            return -1;
                    
                    default: 
                            return -1;
                    
                }
        }
        /// <summary>
        /// Resumes scanning in jjMoveNfa_0 one character past pos. The start state is whatever
        /// jjStopStringLiteralDfa_0 chooses for the literals still in active0.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjStartNfa_0(int pos, long active0)
        {
                return jjMoveNfa_0(jjStopStringLiteralDfa_0(pos, active0), pos + 1);
        }
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjStopAtPos(int pos, int kind)
        {
                jjmatchedKind = kind;
                jjmatchedPos = pos;
                return pos + 1;
        }
        /// <summary>
        /// Records a complete literal of the given kind ending at pos. It then reads one more
        /// character and lets jjMoveNfa_0 continue from state, so a longer match can replace the
        /// literal. On IOException (no more input) the literal stands and pos + 1 is returned.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjStartNfaWithStates_0(int pos, int kind, int state)
        {
                jjmatchedKind = kind;
                jjmatchedPos = pos;
                try
                {
                    curChar = input_stream.readChar();
                }
                catch (global::java.io.IOException)
                {
                    return pos + 1;
                }
                return jjMoveNfa_0(state, pos + 1);
        }
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjMoveStringLiteralDfa0_0()
        {
                switch (curChar)
                {
                    case '\r': 
                        return jjStartNfaWithStates_0(0, 2, 1);
                    
                    case '*': 
                        jjmatchedKind = 5;
                        return jjMoveStringLiteralDfa1_0(128L);
                    
                    case '@': 
                        return jjMoveStringLiteralDfa1_0(7936L);
                    
                    default: 
                        return jjMoveNfa_0(0, 0);
                    
                }
        }
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjMoveStringLiteralDfa1_0(long active0)
        {
                try
                {
                    curChar = input_stream.readChar();
                }
                catch (global::java.io.IOException)
                {
                    jjStopStringLiteralDfa_0(0, active0);
                    return 1;
                }
                switch (curChar)
                {
                    case '/': 
                            if ((active0 & 128L) != 0L)
                                return jjStopAtPos(1, 7);
                            break;
                    
                    case 'C': 
                            return jjMoveStringLiteralDfa2_0(active0, 4096L);
                    
                    case 'p': 
                            return jjMoveStringLiteralDfa2_0(active0, 256L);
                    
                    case 'r': 
                            return jjMoveStringLiteralDfa2_0(active0, 1536L);
                    
                    case 't': 
                            return jjMoveStringLiteralDfa2_0(active0, 2048L);
                    
                    default: 
                            break;
                    
                }
                // No literal continues with this character, so the text read so far goes to the
                // NFA.
                return jjStartNfa_0(0, active0);
        }
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjMoveStringLiteralDfa2_0(long old0, long active0)
        {
                // An empty intersection means the character just dispatched fits no remaining
                // literal.
                if ((active0 &= old0) == 0L)
                    return jjStartNfa_0(0, old0);
                try
                {
                    curChar = input_stream.readChar();
                }
                catch (global::java.io.IOException)
                {
                    jjStopStringLiteralDfa_0(1, active0);
                    return 2;
                }
                switch (curChar)
                {
                    case 'A': 
                            return jjMoveStringLiteralDfa3_0(active0, 4096L);
                    
                    case 'a': 
                            return jjMoveStringLiteralDfa3_0(active0, 256L);
                    
                    case 'e': 
                            return jjMoveStringLiteralDfa3_0(active0, 1536L);
                    
                    case 'h': 
                            return jjMoveStringLiteralDfa3_0(active0, 2048L);
                    
                    default: 
                            break;
                    
                }
                return jjStartNfa_0(1, active0);
        }
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjMoveStringLiteralDfa3_0(long old0, long active0)
        {
                if ((active0 &= old0) == 0L)
                    return jjStartNfa_0(1, old0);
                try
                {
                    curChar = input_stream.readChar();
                }
                catch (global::java.io.IOException)
                {
                    jjStopStringLiteralDfa_0(2, active0);
                    return 3;
                }
                switch (curChar)
                {
                    case 'A': 
                            return jjMoveStringLiteralDfa4_0(active0, 4096L);
                    
                    case 'p': 
                            return jjMoveStringLiteralDfa4_0(active0, 512L);
                    
                    case 'r': 
                            // 'r' is the fourth character of both "@param" and "@throws", hence
                            // 2304 = 256 + 2048.
                            return jjMoveStringLiteralDfa4_0(active0, 2304L);
                    
                    case 't': 
                            return jjMoveStringLiteralDfa4_0(active0, 1024L);
                    
                    default: 
                            break;
                    
                }
                return jjStartNfa_0(2, active0);
        }
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjMoveStringLiteralDfa4_0(long old0, long active0)
        {
                if ((active0 &= old0) == 0L)
                    return jjStartNfa_0(2, old0);
                try
                {
                    curChar = input_stream.readChar();
                }
                catch (global::java.io.IOException)
                {
                    jjStopStringLiteralDfa_0(3, active0);
                    return 4;
                }
                switch (curChar)
                {
                    // '2' can only follow "@CAA", so 4096 is the sole candidate from here on.
                    case '2': 
                            return jjMoveStringLiteralDfa5_0(active0, 4096L);
                    
                    case 'a': 
                            return jjMoveStringLiteralDfa5_0(active0, 256L);
                    
                    case 'l': 
                            return jjMoveStringLiteralDfa5_0(active0, 512L);
                    
                    case 'o': 
                            return jjMoveStringLiteralDfa5_0(active0, 2048L);
                    
                    case 'u': 
                            return jjMoveStringLiteralDfa5_0(active0, 1024L);
                    
                    default: 
                            break;
                    
                }
                return jjStartNfa_0(3, active0);
        }
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjMoveStringLiteralDfa5_0(long old0, long active0)
        {
                if ((active0 &= old0) == 0L)
                    return jjStartNfa_0(3, old0);
                try
                {
                    curChar = input_stream.readChar();
                }
                catch (global::java.io.IOException)
                {
                    jjStopStringLiteralDfa_0(4, active0);
                    return 5;
                }
                switch (curChar)
                {
                    case 'L': 
                            return jjMoveStringLiteralDfa6_0(active0, 4096L);
                    
                    case 'i': 
                            return jjMoveStringLiteralDfa6_0(active0, 512L);
                    
                    case 'm': 
                            // 'm' completes "@param" as kind 8 at position 5, and the NFA then
                            // continues from state 56.
                            if ((active0 & 256L) != 0L)
                                return jjStartNfaWithStates_0(5, 8, 56);
                            break;
                    
                    case 'r': 
                            return jjMoveStringLiteralDfa6_0(active0, 1024L);
                    
                    case 'w': 
                            return jjMoveStringLiteralDfa6_0(active0, 2048L);
                    
                    default: 
                            break;
                    
                }
                return jjStartNfa_0(4, active0);
        }
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjMoveStringLiteralDfa6_0(long old0, long active0)
        {
                if ((active0 &= old0) == 0L)
                    return jjStartNfa_0(4, old0);
                try
                {
                    curChar = input_stream.readChar();
                }
                catch (global::java.io.IOException)
                {
                    jjStopStringLiteralDfa_0(5, active0);
                    return 6;
                }
                switch (curChar)
                {
                    case 'c': 
                            return jjMoveStringLiteralDfa7_0(active0, 512L);
                    
                    case 'e': 
                            return jjMoveStringLiteralDfa7_0(active0, 4096L);
                    
                    // 'n' completes "@return" and 's' completes "@throws"; both are seven
                    // characters, ending at position 6.
                    case 'n': 
                            if ((active0 & 1024L) != 0L)
                                return jjStartNfaWithStates_0(6, 10, 56);
                            break;
                    
                    case 's': 
                            if ((active0 & 2048L) != 0L)
                                return jjStartNfaWithStates_0(6, 11, 56);
                            break;
                    
                    default: 
                            break;
                    
                }
                return jjStartNfa_0(5, active0);
        }
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjMoveStringLiteralDfa7_0(long old0, long active0)
        {
                if ((active0 &= old0) == 0L)
                    return jjStartNfa_0(5, old0);
                try
                {
                    curChar = input_stream.readChar();
                }
                catch (global::java.io.IOException)
                {
                    jjStopStringLiteralDfa_0(6, active0);
                    return 7;
                }
                switch (curChar)
                {
                    // 'a' completes "@replica", eight characters ending at position 7.
                    case 'a': 
                            if ((active0 & 512L) != 0L)
                                return jjStartNfaWithStates_0(7, 9, 56);
                            break;
                    
                    case 'v': 
                            return jjMoveStringLiteralDfa8_0(active0, 4096L);
                    
                    default: 
                            break;
                    
                }
                return jjStartNfa_0(6, active0);
        }
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjMoveStringLiteralDfa8_0(long old0, long active0)
        {
                if ((active0 &= old0) == 0L)
                    return jjStartNfa_0(6, old0);
                try
                {
                    curChar = input_stream.readChar();
                }
                catch (global::java.io.IOException)
                {
                    jjStopStringLiteralDfa_0(7, active0);
                    return 8;
                }
                switch (curChar)
                {
                    case 'e': 
                            return jjMoveStringLiteralDfa9_0(active0, 4096L);
                    
                    default: 
                            break;
                    
                }
                return jjStartNfa_0(7, active0);
        }
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private int jjMoveStringLiteralDfa9_0(long old0, long active0)
        {
                if ((active0 &= old0) == 0L)
                    return jjStartNfa_0(7, old0);
                try
                {
                    curChar = input_stream.readChar();
                }
                catch (global::java.io.IOException)
                {
                    jjStopStringLiteralDfa_0(8, active0);
                    return 9;
                }
                switch (curChar)
                {
                    // 'l' is the tenth character of "@CAA2Level", so the match ends at position 9.
                    case 'l': 
                            if ((active0 & 4096L) != 0L)
                                return jjStartNfaWithStates_0(9, 12, 56);
                            break;
                    
                    default: 
                            break;
                    
                }
                return jjStartNfa_0(8, active0);
        }

        /// <summary>
        /// Starts in lexical state 0 with the debug stream set to standard output. jjrounds holds
        /// 56 round stamps and jjstateSet is twice that size. Both arrays are created once and kept
        /// by ReInit.
        /// </summary>
        public JavadocParserTokenManager(SimpleCharStream stream)
        {
            debugStream = global::java.lang.System.@out;
            jjrounds = new int[56];
            jjstateSet = new int[112];
            curLexState = 0;
            defaultLexState = 0;
            input_stream = stream;
        }

        /// <summary>
        /// Same as the one-argument form, then applies lexState through SwitchTo, which throws for
        /// anything but 0 or 1.
        /// </summary>
        public JavadocParserTokenManager(SimpleCharStream stream, int lexState)
            : this(stream)
        {
            SwitchTo(lexState);
        }

        /// <summary>
        /// Reuses this instance for a new stream. It clears the match position and the next-state
        /// count, returns to defaultLexState and resets the round stamps.
        /// </summary>
        virtual public void  ReInit(SimpleCharStream stream)
        {
                jjmatchedPos = jjnewStateCnt = 0;
                curLexState = defaultLexState;
                input_stream = stream;
                ReInitRounds();
        }

        /// <summary>
        /// The state switch runs after the reset, because ReInit itself restores defaultLexState.
        /// </summary>
        virtual public void  ReInit(SimpleCharStream stream, int lexState)
        {
            ReInit(stream);
            SwitchTo(lexState);
        }

        /// <summary>
        /// Valid states are 0 and 1, the indices of lexStateNames. Any other value throws
        /// TokenMgrError with INVALID_LEXICAL_STATE and leaves curLexState unchanged.
        /// </summary>
        virtual public void  SwitchTo(int lexState)
        {
            if (lexState >= 2 || lexState < 0)
                throw new TokenMgrError("Error: Ignoring invalid lexical state : " + lexState + ". State unchanged.", TokenMgrError.INVALID_LEXICAL_STATE);
            else
                curLexState = lexState;
        }

        /// <summary>
        /// Builds a Token for the kind in jjmatchedKind. Literal kinds share the fixed text from
        /// jjstrLiteralImages, while kinds with a null entry take the matched text from
        /// input_stream. Begin and end line and column come from the stream's current marks.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(4)]
        virtual public Token jjFillToken()
        {
                Token t = Token.newToken(jjmatchedKind);
                t.kind = jjmatchedKind;
                System.String im;
                t.image = ((im = jjstrLiteralImages[jjmatchedKind]) != null)?im:input_stream.GetImage();
                t.beginLine = input_stream.getBeginLine();
                t.beginColumn = input_stream.getBeginColumn();
                t.endLine = input_stream.getEndLine();
                t.endColumn = input_stream.getEndColumn();
                return t;
        }

        /// <summary>
        /// Standard output by default; replaced by setDebugStream.
        /// </summary>
        public global::java.io.PrintStream debugStream;
        /// <summary>
        /// Source of characters; every DFA step after the first pulls the next one from it into
        /// curChar.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(4)]
        public SimpleCharStream input_stream;
        /// <summary>
        /// Round stamp per NFA state, compared with jjround by jjCheckNAdd.
        /// </summary>
        private readonly int[] jjrounds;
        /// <summary>
        /// Next-state list filled by jjCheckNAdd and jjAddStates, with jjnewStateCnt as the next
        /// free index.
        /// </summary>
        private readonly int[] jjstateSet;
        /// <summary>
        /// Last character read; jjMoveStringLiteralDfa0_0 switches on it before reading anything.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(4)]
        public char curChar;
        /// <summary>
        /// Current lexical state, kept to 0 or 1 by SwitchTo.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public int curLexState;
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public int defaultLexState;
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public int jjnewStateCnt;
        /// <summary>
        /// Current round number, matched against jjrounds entries.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public int jjround;
        /// <summary>
        /// Zero-based position of the last character of the best match so far.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public int jjmatchedPos;
        /// <summary>
        /// Token kind of the best match so far; it is an index into jjstrLiteralImages and
        /// jjnewLexState.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public int jjmatchedKind;

        /// <summary>
        /// Sets jjround one above every stamp (Int32.MinValue + 1 against Int32.MinValue), so no
        /// state counts as already added when scanning restarts.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(18)]
        private void  ReInitRounds()
        {
                int i;
                jjround = System.Int32.MinValue + 1;
                // Counts down from 55 to 0 over all 56 slots.
                for (i = 56; i-- > 0; )
                    jjrounds[i] = System.Int32.MinValue;
        }
        /// <summary>
        /// Calls ObjectImpl.clone on this instance, then returns the shallow copy from
        /// object.MemberwiseClone. The inherited method is not virtual, so this declaration hides
        /// it rather than overriding it.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public virtual object MemberwiseClone() 
        {
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
        /// <summary>
        /// Delegates to ObjectImpl.jloToString.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(4227073)]
        public override string ToString() 
        {
            return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
        }
    }
}
