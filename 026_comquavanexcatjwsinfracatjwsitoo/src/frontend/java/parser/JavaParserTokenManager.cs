/*
 * Splits a character stream into token kinds across four lexical states. In state 0 the first
 * character goes to jjMoveStringLiteralDfa0_0, and the chain jjMoveStringLiteralDfa1_0 through
 * jjMoveStringLiteralDfa11_0 reads one more character per step while narrowing two bit sets of
 * literal kinds that are still possible. When those sets empty or input ends,
 * jjStopStringLiteralDfa_0 picks a state and jjMoveNfa_0 carries on with the same current
 * character. The steps share jjmatchedKind and jjmatchedPos as the best match so far and return
 * the number of characters read. jjFillToken turns the recorded match into a JavaToken. A stream
 * must be set through a constructor or ReInit before any scan.
 */
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser {
    using com.ms.vjsharp.lang;
    using com.ms.vjsharp.util;
    using System.IO;
    using com.ms.vjsharp.cor;
    using global::java.io;
    
    
    [com.ms.vjsharp.cor.JavaInterfaces("1;com/quavanex/catjwsinfra/catjwsitools/frontend/java/parser/JavaParserConstan" +
        "ts;")]
    public partial class JavaParserTokenManager : com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.JavaParserConstants {
        
        /// <summary>
        /// Starts as java.lang.System.out; setDebugStream replaces it with any PrintStream the
        /// caller passes.
        /// </summary>
        public global::java.io.PrintStream debugStream = global::java.lang.System.@out;

        /// <summary>
        /// Each jjbitVec table is four 64-bit words, a 256-bit set. jjCanMove_0 and jjCanMove_1
        /// test one word of a table against a mask from the caller. jjbitVec0 and jjbitVec2 hold
        /// identical words, so in jjCanMove_0 the choice between them only changes which index and
        /// mask pair is used.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjbitVec0 = new long[] {
                unchecked((long)0x0L), 
                unchecked((long)0x0L), 
                unchecked((long)0xffffffffffffffffL), 
                unchecked((long)0xffffffffffffffffL)};

        /// <summary>
        /// Read by jjCanMove_0 only when hiByte is 0, indexed by i2 and masked with l2.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjbitVec2 = new long[] {
                unchecked((long)0x0L), 
                unchecked((long)0x0L), 
                unchecked((long)0xffffffffffffffffL), 
                unchecked((long)0xffffffffffffffffL)};

        /// <summary>
        /// jjCanMove_1 uses this table for every hiByte that has no table of its own. Unlike the
        /// per-hiByte tables, it is indexed by i1 and masked with l1.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjbitVec3 = new long[] {
                unchecked((long)0x1ff00000fffffffeL), 
                unchecked((long)0xffffffffffffc000L), 
                unchecked((long)0x0L), 
                unchecked((long)0x0L)};

        /// <summary>
        /// Used by jjCanMove_1 when hiByte is 0, indexed by i2 and masked with l2.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjbitVec4 = new long[] {
                unchecked((long)0xffff00000000000L), 
                unchecked((long)0x0L), 
                unchecked((long)0x100002200L), 
                unchecked((long)0x5f000000000000L)};

        /// <summary>
        /// Used by jjCanMove_1 when hiByte is 48.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjbitVec5 = new long[] {
                unchecked((long)0x3000020000000L), 
                unchecked((long)0xa1000000000000L), 
                unchecked((long)0x2200L), 
                unchecked((long)0x0L)};

        /// <summary>
        /// Used by jjCanMove_1 when hiByte is 49.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjbitVec6 = new long[] {
                unchecked((long)0xff7fffffff7fffffL), 
                unchecked((long)0xff7fffffff7fffffL), 
                unchecked((long)0xff7fffffL), 
                unchecked((long)0x0L)};

        /// <summary>
        /// Used by jjCanMove_1 when hiByte is 51.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjbitVec7 = new long[] {
                unchecked((long)0xffffffffL), 
                unchecked((long)0x0L), 
                unchecked((long)0x0L), 
                unchecked((long)0x0L)};

        /// <summary>
        /// Used by jjCanMove_1 when hiByte is 61.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjbitVec8 = new long[] {
                unchecked((long)0x1ff0000000000L), 
                unchecked((long)0x0L), 
                unchecked((long)0x0L), 
                unchecked((long)0x0L)};

        /// <summary>
        /// Flat list of NFA state numbers. jjAddStates and both jjCheckNAddStates overloads take
        /// index ranges into this list, not state numbers. A range start..end is inclusive, so
        /// jjCheckNAddStates(4, 6) adds the states stored at indices 4, 5 and 6, which are 0, 1 and
        /// 2. jjCheckNAddStates(0) adds the pair at indices 0 and 1, states 35 and 36.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly int[] jjnextStates = new int[] {
                35, 36, 46, 52, 0, 1, 2, 4, 5, 7, 
                9, 10, 14, 16, 18, 20, 37, 38, 41, 42, 
                9, 10, 16, 18, 20, 11, 12, 19, 21, 4, 
                5, 7, 6, 8, 4, 5, 7, 44, 45};

        /// <summary>
        /// Indexed by token kind. For a non-null entry, jjFillToken uses that fixed text as the
        /// image of every token of that kind. For a null entry, jjFillToken copies the matched text
        /// from the stream instead. For example, kind 74, which jjMoveStringLiteralDfa0_0 stops on
        /// for character code 40, takes its image from entry 74 without reading the stream.
        /// </summary>
        public static readonly string[] jjstrLiteralImages = new string[] {
                "", 
                "/*", 
                "*/", 
                "//", 
                null, 
                null, 
                null, 
                "\u005c\u006e", 
                "\u005c\u0072", 
                "\u005c\u0072\u005c\u006e", 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                null, 
                "\u0028", 
                "\u0029", 
                "\u007b", 
                "\u007d", 
                "\u005b", 
                "\u005d", 
                "\u003b", 
                ",", 
                ".", 
                "\u003d", 
                "\u003e", 
                "\u003c", 
                "\u0021", 
                "\u007e", 
                "\u003f", 
                "\u003a", 
                "\u003d\u003d", 
                "\u003c\u003d", 
                "\u003e\u003d", 
                "\u0021\u003d", 
                "\u007c\u007c", 
                "\u0026\u0026", 
                "\u002b\u002b", 
                "\u002d\u002d", 
                "\u002b", 
                "\u002d", 
                "\u002a", 
                "\u002f", 
                "\u0026", 
                "\u007c", 
                "\u005e", 
                "\u0025", 
                "\u003c\u003c", 
                "\u003e\u003e", 
                "\u003e\u003e\u003e", 
                "\u002b\u003d", 
                "\u002d\u003d", 
                "\u002a\u003d", 
                "\u002f\u003d", 
                "\u0026\u003d", 
                "\u007c\u003d", 
                "\u005e\u003d", 
                "\u0025\u003d", 
                "\u003c\u003c\u003d", 
                "\u003e\u003e\u003d", 
                "\u003e\u003e\u003e\u003d"};

        /// <summary>
        /// One name per lexical state, indexed by curLexState. Its four entries match the range 0
        /// to 3 that SwitchTo accepts.
        /// </summary>
        public static readonly string[] lexStateNames = new string[] {
                "DEFAULT", 
                "IN_SINGLE_LINE_COMMENT", 
                "IN_FORMAL_COMMENT", 
                "IN_MULTI_LINE_COMMENT"};

        /// <summary>
        /// One entry per token kind, giving the lexical state to enter after matching that kind, or
        /// -1 to stay in the current state. Kinds 6, 7 and 8 switch to states 1, 2 and 3
        /// respectively, and kinds 9, 10 and 11 return to state 0.
        /// </summary>
        public static readonly int[] jjnewLexState = new int[] {
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                1, 
                2, 
                3, 
                0, 
                0, 
                0, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1, 
                -1};

        /// <summary>
        /// Like the three masks after it, this is two 64-bit words. The literal-matching methods in
        /// this class lay out their active0/active1 masks as bit k of the first word for kind k and
        /// bit k of the second word for kind 64 + k.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjtoToken = new long[] {
                unchecked((long)0xffffffffffff801L), 
                unchecked((long)0x3fffff0L)};

        /// <summary>
        /// Its bits, 0x3e, contain every bit of jjtoSpecial (0x3c) and share none with jjtoMore
        /// (0x40).
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjtoSkip = new long[] {
                unchecked((long)0x3eL), 
                unchecked((long)0x0L)};

        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjtoSpecial = new long[] {
                unchecked((long)0x3cL), 
                unchecked((long)0x0L)};

        /// <summary>
        /// Its one bit is bit 6 of the first word. Kind 6 is the kind jjMoveStringLiteralDfa1_0
        /// stops on for a second code 47 after a first, and jjnewLexState sends it to state 1.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(24)]
        public static readonly long[] jjtoMore = new long[] {
                unchecked((long)0x40L), 
                unchecked((long)0x0L)};

        /// <summary>
        /// Supplies every character the scanning steps read, plus the text and line/column
        /// positions in jjFillToken. It is set by the constructors and ReInit and must be non-null
        /// before scanning, since the read calls use it directly.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(4)]
        public JavaCharStream input_stream;

        /// <summary>
        /// One round stamp per NFA state; 52 matches the loop bound in ReInitRounds. jjCheckNAdd
        /// compares a state's stamp with jjround, so a state enters jjstateSet at most once per
        /// round.
        /// </summary>
        private readonly int[] jjrounds = new int[52];

        /// <summary>
        /// Pending NFA states, written at index jjnewStateCnt upward by jjCheckNAdd and
        /// jjAddStates. Its 104 slots are twice the 52 stamped states.
        /// </summary>
        private readonly int[] jjstateSet = new int[104];

        /// <summary>
        /// Text gathered by the kind 7 action in MoreLexicalActions. It is created from the stream
        /// suffix when null and appended to afterwards.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public global::java.lang.StringBuffer image;

        /// <summary>
        /// Characters matched since the last kind 7 action. MoreLexicalActions adds each match
        /// length to it and sets it back to 0 after copying that many characters into image.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public int jjimageLen;

        /// <summary>
        /// Length of the latest match, jjmatchedPos + 1, stored by MoreLexicalActions as it adds to
        /// jjimageLen.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public int lengthOfMatch;

        /// <summary>
        /// The last character read. Each scanning step switches on it, and the next read overwrites
        /// it. When a step falls back to the NFA, it therefore still holds the character the
        /// literal chain could not use.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(4)]
        public char curChar;

        /// <summary>
        /// Index into lexStateNames of the active state. In the code here, only SwitchTo and ReInit
        /// change it.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public int curLexState = 0;

        /// <summary>
        /// The state that ReInit(stream) returns to. It starts at 0 and nothing here assigns it.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public int defaultLexState = 0;

        /// <summary>
        /// Count of filled entries in jjstateSet. jjCheckNAdd and jjAddStates write at this index
        /// and then increment it; ReInit sets it to 0.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public int jjnewStateCnt;

        /// <summary>
        /// Current round stamp compared against jjrounds. ReInitRounds sets it one above the value
        /// it writes into every jjrounds entry.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public int jjround;

        /// <summary>
        /// Zero-based index of the last character of the best match so far. jjStopAtPos returns
        /// this index plus one.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public int jjmatchedPos;

        /// <summary>
        /// Kind of the best match so far. jjFillToken reads it to build the token, and
        /// MoreLexicalActions and SkipLexicalActions switch on it.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0)]
        public int jjmatchedKind;

        public virtual void  setDebugStream(global::java.io.PrintStream ds) {
            debugStream = ds;
        }
        
        /// <summary>
        /// Picks the NFA state to resume from when the literal chain stops after accepting
        /// characters 0..pos with the kinds in active0/active1 still open; -1 means no state. In
        /// each case, a bit in the mask paired with the kind 71 assignment records kind 71 at this
        /// length and resumes at state 32. A bit only in the other mask resumes at 32 and leaves
        /// the recorded match alone. The end-of-input handlers call this only for that side effect
        /// and discard the returned state.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjStopStringLiteralDfa_0(int pos, long active0, long active1) {
            // Example: for input code 100, code 111, then end of input, jjMoveStringLiteralDfa1_0
            // records kind 24 at position 1. jjMoveStringLiteralDfa2_0 then calls here with pos 1
            // and only bit 25 open. Bit 25 fails the 0x7ffffffbfcffe000 test and passes
            // 0x403000000, so the result is 32 and kind 24 stays recorded.
            switch (pos)
            {
                
                case 0: 
                    // After one character, bits 6 and 8 of active0 or bits 37 and 48 of active1
                    // resume at state 2; these are the kinds a leading code 47 can lead to. Bit 18
                    // of active1, kind 82, resumes at state 8, as in the code 46 case of
                    // jjMoveStringLiteralDfa0_0.
                    if ((((active0 & unchecked((long)0x140L)) != (long)0L) || ((active1 & unchecked((long)0x1002000000000L)) != (long)0L))) {
                        return 2;
                    }
                    if ((active1 & unchecked((long)0x40000L)) != (long)0L) {
                        return 8;
                    }
                    // Bits 13 to 62 of active0 are the word literals started by letter codes. Here
                    // kind 71 is recorded without setting jjmatchedPos.
                    if ((active0 & unchecked((long)0x7fffffffffffe000L)) != (long)0L) {
                        jjmatchedKind = 71;
                        return 32;
                    }
                    return -1;

                case 1: 
                    // Bit 8 of active0, kind 8, resumes at NFA state 0. This is the same state
                    // jjMoveStringLiteralDfa1_0 gives when it completes kind 8 directly.
                    if ((active0 & unchecked((long)0x100L)) != (long)0L) {
                        return 0;
                    }
                    if ((active0 & unchecked((long)0x7ffffffbfcffe000L)) != (long)0L) {
                        // The guard keeps kind 71 from replacing a match already recorded at this
                        // exact position. It only applies when the recorded match ends here.
                        if (jjmatchedPos != 1) {
                            jjmatchedKind = 71;
                            jjmatchedPos = 1;
                        }
                        return 32;
                    }
                    if ((active0 & unchecked((long)0x403000000L)) != (long)0L) {
                        return 32;
                    }
                    return -1;

                case 2: 
                    if ((active0 & unchecked((long)0x77fffb3afeffe000L)) != (long)0L) {
                        if (jjmatchedPos != 2) {
                            jjmatchedKind = 71;
                            jjmatchedPos = 2;
                        }
                        return 32;
                    }
                    if ((active0 & unchecked((long)0x80004c100000000L)) != (long)0L) {
                        return 32;
                    }
                    return -1;

                case 3: 
                    // In this case the mask that leaves the match alone is tested first. The kind
                    // 71 branch has no position guard, so it overwrites whatever was recorded
                    // earlier at another position.
                    if ((active0 & unchecked((long)0x14400902040b0000L)) != (long)0L) {
                        return 32;
                    }
                    if ((active0 & unchecked((long)0x63bff2b8faf4e000L)) != (long)0L) {
                        jjmatchedKind = 71;
                        jjmatchedPos = 3;
                        return 32;
                    }
                    return -1;

                case 4: 
                    // Same guarded pattern as position 1 and 2, for the fifth accepted character.
                    if ((active0 & unchecked((long)0x2235f2b80ac06000L)) != (long)0L) {
                        if (jjmatchedPos != 4) {
                            jjmatchedKind = 71;
                            jjmatchedPos = 4;
                        }
                        return 32;
                    }
                    if ((active0 & unchecked((long)0x418a0000f0348000L)) != (long)0L) {
                        return 32;
                    }
                    return -1;

                case 5: 
                    // From position 5 to 10 the kind 71 branch is again unguarded and tested
                    // first.
                    if ((active0 & unchecked((long)0x222070a848c06000L)) != (long)0L) {
                        jjmatchedKind = 71;
                        jjmatchedPos = 5;
                        return 32;
                    }
                    if ((active0 & unchecked((long)0x115821002000000L)) != (long)0L) {
                        return 32;
                    }
                    return -1;

                case 6: 
                    if ((active0 & unchecked((long)0x222040a800402000L)) != (long)0L) {
                        jjmatchedKind = 71;
                        jjmatchedPos = 6;
                        return 32;
                    }
                    if ((active0 & unchecked((long)0x300048804000L)) != (long)0L) {
                        return 32;
                    }
                    return -1;

                case 7: 
                    if ((active0 & unchecked((long)0x22040a800000000L)) != (long)0L) {
                        jjmatchedKind = 71;
                        jjmatchedPos = 7;
                        return 32;
                    }
                    if ((active0 & unchecked((long)0x2000000000402000L)) != (long)0L) {
                        return 32;
                    }
                    return -1;

                case 8: 
                    if ((active0 & unchecked((long)0x20002800000000L)) != (long)0L) {
                        jjmatchedKind = 71;
                        jjmatchedPos = 8;
                        return 32;
                    }
                    if ((active0 & unchecked((long)0x200408000000000L)) != (long)0L) {
                        return 32;
                    }
                    return -1;

                case 9: 
                    if ((active0 & unchecked((long)0x20000000000000L)) != (long)0L) {
                        jjmatchedKind = 71;
                        jjmatchedPos = 9;
                        return 32;
                    }
                    if ((active0 & unchecked((long)0x2800000000L)) != (long)0L) {
                        return 32;
                    }
                    return -1;

                case 10: 
                    // After eleven characters only bit 53 can still be open; it is the kind
                    // jjMoveStringLiteralDfa11_0 completes on code 100.
                    if ((active0 & unchecked((long)0x20000000000000L)) != (long)0L) {
                        jjmatchedKind = 71;
                        jjmatchedPos = 10;
                        return 32;
                    }
                    return -1;

                // Beyond index 10 no literal is open, so no resume state is offered.
                default: 
                    return -1;
                
            }
        }
        
        /// <summary>
        /// Hands the scan to the NFA. jjStopStringLiteralDfa_0 picks the state for the pos + 1
        /// characters already accepted, and jjMoveNfa_0 starts at index pos + 1. At that point
        /// curChar already holds the character the literal chain could not use.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjStartNfa_0(int pos, long active0, long active1) {
            return jjMoveNfa_0(jjStopStringLiteralDfa_0(pos, active0, active1), pos + 1);
        }
        
        /// <summary>
        /// Records a finished literal of the given kind ending at index pos. It returns pos + 1,
        /// the character count of the match, and reads nothing further.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjStopAtPos(int pos, int kind) {
            jjmatchedKind = kind;
            jjmatchedPos = pos;
            return pos + 1;
        }
        
        /// <summary>
        /// Records kind at pos, reads one more character, and lets the NFA continue from state with
        /// that character at index pos + 1. If the read throws IOException, the recorded match
        /// stands and pos + 1 is returned. Every completed word literal uses this with state 32, so
        /// characters following the word are still scanned.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjStartNfaWithStates_0(int pos, int kind, int state) {
            jjmatchedKind = kind;
            jjmatchedPos = pos;
            try
            {
                // This read must happen before jjMoveNfa_0, because the NFA starts from curChar at
                // index pos + 1.
                curChar = input_stream.readChar();
            }
            catch (global::java.io.IOException)
            {
                return pos + 1;
            }
            return jjMoveNfa_0(state, pos + 1);
        }
        
        /// <summary>
        /// First step of state 0, switching on the character already in curChar. Single characters
        /// that begin no longer literal stop at once through jjStopAtPos. Characters that can begin
        /// longer symbol literals record their own kind and pass the longer candidates in active1.
        /// Letter codes record nothing and pass word literal candidates in active0. Every other
        /// character goes to NFA state 3 at position 0.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa0_0() {
            switch ((int)curChar)
            {
                
                case 33: 
                    // Example: code 33 records kind 86 and leaves bit 29 of active1 (kind 93)
                    // open. If the next character is code 61, jjMoveStringLiteralDfa1_0 stops at
                    // position 1 with kind 93 and returns 2.
                    jjmatchedKind = 86;
                    return jjMoveStringLiteralDfa1_0(0L, unchecked((long)0x20000000L));

                case 37: 
                    jjmatchedKind = 105;
                    return jjMoveStringLiteralDfa1_0(0L, unchecked((long)0x10000000000000L));

                case 38: 
                    jjmatchedKind = 102;
                    return jjMoveStringLiteralDfa1_0(0L, unchecked((long)0x2000080000000L));

                case 40: 
                    return jjStopAtPos(0, 74);

                case 41: 
                    return jjStopAtPos(0, 75);

                case 42: 
                    jjmatchedKind = 100;
                    return jjMoveStringLiteralDfa1_0(0L, unchecked((long)0x800000000000L));

                case 43: 
                    jjmatchedKind = 98;
                    return jjMoveStringLiteralDfa1_0(0L, unchecked((long)0x200100000000L));

                case 44: 
                    return jjStopAtPos(0, 81);

                case 45: 
                    jjmatchedKind = 99;
                    return jjMoveStringLiteralDfa1_0(0L, unchecked((long)0x400200000000L));

                case 46: 
                    // Kind 82 is recorded for the single character, but scanning continues in the
                    // NFA from state 8 with the next character.
                    return jjStartNfaWithStates_0(0, 82, 8);

                case 47: 
                    // Code 47 keeps bits 6 and 8 of active0 and bit 48 of active1 (kind 112). A
                    // second code 47 completes kind 6 and a following code 42 completes kind 8;
                    // jjnewLexState sends these two kinds to states 1 and 3.
                    jjmatchedKind = 101;
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0x140L), unchecked((long)0x1000000000000L));

                case 58: 
                    return jjStopAtPos(0, 89);

                case 59: 
                    return jjStopAtPos(0, 80);

                case 60: 
                    jjmatchedKind = 85;
                    return jjMoveStringLiteralDfa1_0(0L, unchecked((long)0x20040008000000L));

                case 61: 
                    jjmatchedKind = 83;
                    return jjMoveStringLiteralDfa1_0(0L, unchecked((long)0x4000000L));

                case 62: 
                    // Example for codes 62, 62, 62, 61: this records kind 84 and opens kinds 92,
                    // 107, 108, 118 and 119. The next three steps record 107 at position 1 and 108
                    // at position 2, then stop on kind 119 at position 3, returning 4. With 62,
                    // 62, 61 the third step stops on kind 118 instead and returns 3.
                    jjmatchedKind = 84;
                    return jjMoveStringLiteralDfa1_0(0L, unchecked((long)0xc0180010000000L));

                case 63: 
                    return jjStopAtPos(0, 88);

                case 91: 
                    return jjStopAtPos(0, 78);

                case 93: 
                    return jjStopAtPos(0, 79);

                case 94: 
                    jjmatchedKind = 104;
                    return jjMoveStringLiteralDfa1_0(0L, unchecked((long)0x8000000000000L));

                case 97: 
                    // Letter codes set no jjmatchedKind, because one letter completes no literal
                    // here. The active0 bits passed are the word literal kinds this letter can
                    // start.
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0x2000L), 0L);

                case 98: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0x1c000L), 0L);

                case 99: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0x7e0000L), 0L);

                case 100: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0x3800000L), 0L);

                case 101: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0xc000000L), 0L);

                case 102: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0x1f0000000L), 0L);

                // Example: code 103 opens only bit 33. Codes 111 and 116 keep it, and a fourth
                // code 111 completes kind 33 in jjMoveStringLiteralDfa3_0, which then reads on
                // from NFA state 32.
                case 103: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0x200000000L), 0L);

                case 105: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0xfc00000000L), 0L);

                case 108: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0x10000000000L), 0L);

                case 110: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0xe0000000000L), 0L);

                case 112: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0xf00000000000L), 0L);

                case 114: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0x1000000000000L), 0L);

                case 115: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0x3e000000000000L), 0L);

                case 116: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0xfc0000000000000L), 0L);

                case 118: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0x3000000000000000L), 0L);

                case 119: 
                    return jjMoveStringLiteralDfa1_0(unchecked((long)0x4000000000000000L), 0L);

                case 123: 
                    return jjStopAtPos(0, 76);

                case 124: 
                    jjmatchedKind = 103;
                    return jjMoveStringLiteralDfa1_0(0L, unchecked((long)0x4000040000000L));

                case 125: 
                    return jjStopAtPos(0, 77);

                case 126: 
                    return jjStopAtPos(0, 87);

                default: 
                    // No literal starts with this character, so the NFA takes it from start state
                    // 3 with nothing recorded by the literal chain.
                    return jjMoveNfa_0(3, 0);
                
            }
        }
        
        /// <summary>
        /// Reads the second character. It then finishes a two-character literal, or records a
        /// shorter match and passes narrowed candidates to jjMoveStringLiteralDfa2_0, or falls back
        /// to the NFA. The masks it passes on are the kinds each second character allows;
        /// jjMoveStringLiteralDfa2_0 intersects them with active0/active1.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa1_0(long active0, long active1) {
            try
            {
                curChar = input_stream.readChar();
            }
            catch (global::java.io.IOException)
            {
                // Input ended after one character. The call may record kind 71 if a word literal
                // was open; any single-character match already recorded stands, and 1 is returned.
                jjStopStringLiteralDfa_0(0, active0, active1);
                return 1;
            }
            switch ((int)curChar)
            {
                
                case 38: 
                    if (((active1 & unchecked((long)0x80000000L))) != (long)0L) {
                        return jjStopAtPos(1, 95);
                    }
                    break;

                case 42: 
                    // Code 42 after code 47 records kind 8 and continues in the NFA from state 0
                    // instead of stopping, so the text that follows is still examined.
                    if (((active0 & unchecked((long)0x100L))) != (long)0L) {
                        return jjStartNfaWithStates_0(1, 8, 0);
                    }
                    break;

                case 43: 
                    if (((active1 & unchecked((long)0x100000000L))) != (long)0L) {
                        return jjStopAtPos(1, 96);
                    }
                    break;

                case 45: 
                    if (((active1 & unchecked((long)0x200000000L))) != (long)0L) {
                        return jjStopAtPos(1, 97);
                    }
                    break;

                case 47: 
                    if (((active0 & unchecked((long)0x40L))) != (long)0L) {
                        return jjStopAtPos(1, 6);
                    }
                    break;

                case 60: 
                    // A second code 60 records kind 106 at position 1 when it is open and passes
                    // only kind 117 on. A following code 61 completes kind 117 in
                    // jjMoveStringLiteralDfa2_0.
                    if (((active1 & unchecked((long)0x40000000000L))) != (long)0L) {
                        jjmatchedKind = 106;
                        jjmatchedPos = 1;
                    }
                    return jjMoveStringLiteralDfa2_0(active0, 0L, active1, unchecked((long)0x20000000000000L));

                case 61: 
                    // Code 61 completes the two-character kind the first character left open.
                    // Every first character here opens at most one bit of this chain, so the order
                    // of the tests does not change the result.
                    if (((active1 & unchecked((long)0x4000000L))) != (long)0L) {
                        return jjStopAtPos(1, 90);
                    }
                    else if (((active1 & unchecked((long)0x8000000L))) != (long)0L) {
                        return jjStopAtPos(1, 91);
                    }
                    else if (((active1 & unchecked((long)0x10000000L))) != (long)0L) {
                        return jjStopAtPos(1, 92);
                    }
                    else if (((active1 & unchecked((long)0x20000000L))) != (long)0L) {
                        return jjStopAtPos(1, 93);
                    }
                    else if (((active1 & unchecked((long)0x200000000000L))) != (long)0L) {
                        return jjStopAtPos(1, 109);
                    }
                    else if (((active1 & unchecked((long)0x400000000000L))) != (long)0L) {
                        return jjStopAtPos(1, 110);
                    }
                    else if (((active1 & unchecked((long)0x800000000000L))) != (long)0L) {
                        return jjStopAtPos(1, 111);
                    }
                    else if (((active1 & unchecked((long)0x1000000000000L))) != (long)0L) {
                        return jjStopAtPos(1, 112);
                    }
                    else if (((active1 & unchecked((long)0x2000000000000L))) != (long)0L) {
                        return jjStopAtPos(1, 113);
                    }
                    else if (((active1 & unchecked((long)0x4000000000000L))) != (long)0L) {
                        return jjStopAtPos(1, 114);
                    }
                    else if (((active1 & unchecked((long)0x8000000000000L))) != (long)0L) {
                        return jjStopAtPos(1, 115);
                    }
                    else if (((active1 & unchecked((long)0x10000000000000L))) != (long)0L) {
                        return jjStopAtPos(1, 116);
                    }
                    break;

                case 62: 
                    // A second code 62 records kind 107 when it is open and keeps kinds 108, 118
                    // and 119 as candidates for the third character.
                    if (((active1 & unchecked((long)0x80000000000L))) != (long)0L) {
                        jjmatchedKind = 107;
                        jjmatchedPos = 1;
                    }
                    return jjMoveStringLiteralDfa2_0(active0, 0L, active1, unchecked((long)0xc0100000000000L));

                case 97: 
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0x120010060000L), active1, 0L);

                case 98: 
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0x2000L), active1, 0L);

                case 101: 
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0x1040000800000L), active1, 0L);

                case 102: 
                    // A word literal complete at two characters: kind 34 is recorded and the NFA
                    // reads on from state 32.
                    if (((active0 & unchecked((long)0x400000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(1, 34, 32);
                    }
                    break;

                case 104: 
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0x41c2000000080000L), active1, 0L);

                case 105: 
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0x60000000L), active1, 0L);

                case 108: 
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0x84100000L), active1, 0L);

                case 109: 
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0x1800000000L), active1, 0L);

                case 110: 
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0xe000000000L), active1, 0L);

                case 111: 
                    // Kind 24 is recorded at position 1 when it is open, while longer candidates
                    // with the same two characters, such as bit 25, stay open for the next step.
                    if (((active0 & unchecked((long)0x1000000L))) != (long)0L) {
                        jjmatchedKind = 24;
                        jjmatchedPos = 1;
                    }
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0x3000010302604000L), active1, 0L);

                case 114: 
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0xe00600000008000L), active1, 0L);

                case 116: 
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0x4000000000000L), active1, 0L);

                case 117: 
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0x8880000000000L), active1, 0L);

                case 119: 
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0x10000000000000L), active1, 0L);

                case 120: 
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0x8000000L), active1, 0L);

                case 121: 
                    return jjMoveStringLiteralDfa2_0(active0, unchecked((long)0x20000000010000L), active1, 0L);

                case 124: 
                    if (((active1 & unchecked((long)0x40000000L))) != (long)0L) {
                        return jjStopAtPos(1, 94);
                    }
                    break;

                default: 
                    break;
                
            }
            // The second character ended the literal chain. The NFA resumes from the state chosen
            // for the one accepted character, with curChar still holding this second character.
            return jjStartNfa_0(0, active0, active1);
        }
        
        /// <summary>
        /// Third-character step. The compound assignments inside the test store the intersection
        /// into active0 and active1, leaving only kinds that both earlier characters and the latest
        /// one allow. If nothing remains, the latest character goes to the NFA, with the older
        /// masks choosing the start state, and nothing more is read.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa2_0(long old0, long active0, long old1, long active1) {
            if (((active0 &= old0) | (active1 &= old1)) == (long)0L)
            {
                return jjStartNfa_0(0, old0, old1);
            }
            try
            {
                curChar = input_stream.readChar();
            }
            catch (global::java.io.IOException)
            {
                // Input ended after two accepted characters, so 2 is returned. The call may first
                // record kind 71 at position 1 for open word literals.
                jjStopStringLiteralDfa_0(1, active0, active1);
                return 2;
            }
            switch ((int)curChar)
            {
                
                case 61: 
                    if (((active1 & unchecked((long)0x20000000000000L))) != (long)0L) {
                        return jjStopAtPos(2, 117);
                    }
                    else if (((active1 & unchecked((long)0x40000000000000L))) != (long)0L) {
                        return jjStopAtPos(2, 118);
                    }
                    break;

                case 62: 
                    // Third code 62: kind 108 is recorded when it is open, and only kind 119 is
                    // passed on to wait for code 61.
                    if (((active1 & unchecked((long)0x100000000000L))) != (long)0L) {
                        jjmatchedKind = 108;
                        jjmatchedPos = 2;
                    }
                    return jjMoveStringLiteralDfa3_0(active0, 0L, active1, unchecked((long)0x80000000000000L));

                case 97: 
                    return jjMoveStringLiteralDfa3_0(active0, unchecked((long)0x204000000180000L), active1, 0L);

                case 98: 
                    return jjMoveStringLiteralDfa3_0(active0, unchecked((long)0x800000000000L), active1, 0L);

                case 99: 
                    return jjMoveStringLiteralDfa3_0(active0, unchecked((long)0x100000000000L), active1, 0L);

                case 101: 
                    return jjMoveStringLiteralDfa3_0(active0, unchecked((long)0x8000L), active1, 0L);

                case 102: 
                    return jjMoveStringLiteralDfa3_0(active0, unchecked((long)0x800000L), active1, 0L);

                case 105: 
                    return jjMoveStringLiteralDfa3_0(active0, unchecked((long)0x5050200000000000L), active1, 0L);

                case 108: 
                    return jjMoveStringLiteralDfa3_0(active0, unchecked((long)0x2000080010000000L), active1, 0L);

                case 110: 
                    return jjMoveStringLiteralDfa3_0(active0, unchecked((long)0x20010060600000L), active1, 0L);

                case 111: 
                    return jjMoveStringLiteralDfa3_0(active0, unchecked((long)0x2400080004000L), active1, 0L);

                case 112: 
                    return jjMoveStringLiteralDfa3_0(active0, unchecked((long)0x8001800000000L), active1, 0L);

                case 114: 
                    // Kind 32 completes at three characters only if it is still open. Otherwise
                    // the candidates for code 114 continue.
                    if (((active0 & unchecked((long)0x100000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(2, 32, 32);
                    }
                    return jjMoveStringLiteralDfa3_0(active0, unchecked((long)0x180000000000000L), active1, 0L);

                case 115: 
                    return jjMoveStringLiteralDfa3_0(active0, unchecked((long)0x2004022000L), active1, 0L);

                case 116: 
                    // Kind 38 is recorded at position 2 when it is open, and the longer candidates
                    // still continue. If the next step's intersection is empty, the fallback
                    // through jjStopStringLiteralDfa_0 keeps kind 38 recorded.
                    if (((active0 & unchecked((long)0x4000000000L))) != (long)0L) {
                        jjmatchedKind = 38;
                        jjmatchedPos = 2;
                    }
                    return jjMoveStringLiteralDfa3_0(active0, unchecked((long)0x1028208050000L), active1, 0L);

                case 117: 
                    return jjMoveStringLiteralDfa3_0(active0, unchecked((long)0x400000002000000L), active1, 0L);

                case 119: 
                    if (((active0 & unchecked((long)0x40000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(2, 42, 32);
                    }
                    break;

                case 121: 
                    if (((active0 & unchecked((long)0x800000000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(2, 59, 32);
                    }
                    break;

                default: 
                    break;
                
            }
            return jjStartNfa_0(1, active0, active1);
        }
        
        /// <summary>
        /// Fourth-character step, with the same narrowing, fallback and end-of-input handling as
        /// jjMoveStringLiteralDfa2_0. Code 61 completes kind 119 when it is open. The letter cases
        /// either complete a four-character word literal and resume the NFA at state 32, or pass
        /// longer candidates on.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa3_0(long old0, long active0, long old1, long active1) {
            if (((active0 &= old0) | (active1 &= old1)) == (long)0L)
            {
                return jjStartNfa_0(1, old0, old1);
            }
            try
            {
                curChar = input_stream.readChar();
            }
            catch (global::java.io.IOException)
            {
                jjStopStringLiteralDfa_0(2, active0, active1);
                return 3;
            }
            switch ((int)curChar)
            {
                
                case 61: 
                    // This is the last test of the second candidate word in the chain. Later steps
                    // only read active0.
                    if (((active1 & unchecked((long)0x80000000000000L))) != (long)0L) {
                        return jjStopAtPos(3, 119);
                    }
                    break;

                case 97: 
                    return jjMoveStringLiteralDfa4_0(active0, unchecked((long)0x20000000e0808000L), active1, 0L);

                case 98: 
                    return jjMoveStringLiteralDfa4_0(active0, unchecked((long)0x2000000L), active1, 0L);

                case 99: 
                    return jjMoveStringLiteralDfa4_0(active0, unchecked((long)0x20000000040000L), active1, 0L);

                case 100: 
                    if (((active0 & unchecked((long)0x1000000000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(3, 60, 32);
                    }
                    break;

                case 101: 
                    // Several four-character word literals end on code 101. The chain completes
                    // the first open one, and longer candidates continue only when none of them is
                    // open.
                    if (((active0 & unchecked((long)0x10000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(3, 16, 32);
                    }
                    else if (((active0 & unchecked((long)0x20000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(3, 17, 32);
                    }
                    else if (((active0 & unchecked((long)0x4000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(3, 26, 32);
                    }
                    else if (((active0 & unchecked((long)0x400000000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(3, 58, 32);
                    }
                    return jjMoveStringLiteralDfa4_0(active0, unchecked((long)0x8008008000000L), active1, 0L);

                case 103: 
                    if (((active0 & unchecked((long)0x10000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(3, 40, 32);
                    }
                    break;

                case 105: 
                    return jjMoveStringLiteralDfa4_0(active0, unchecked((long)0x20000000000L), active1, 0L);

                case 107: 
                    return jjMoveStringLiteralDfa4_0(active0, unchecked((long)0x100000000000L), active1, 0L);

                case 108: 
                    if (((active0 & unchecked((long)0x80000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(3, 43, 32);
                    }
                    return jjMoveStringLiteralDfa4_0(active0, unchecked((long)0x4000800800000000L), active1, 0L);

                case 110: 
                    return jjMoveStringLiteralDfa4_0(active0, unchecked((long)0x200000000000000L), active1, 0L);

                case 111: 
                    if (((active0 & unchecked((long)0x200000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(3, 33, 32);
                    }
                    return jjMoveStringLiteralDfa4_0(active0, unchecked((long)0x180001000000000L), active1, 0L);

                case 114: 
                    if (((active0 & unchecked((long)0x80000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(3, 19, 32);
                    }
                    return jjMoveStringLiteralDfa4_0(active0, unchecked((long)0x2000000000000L), active1, 0L);

                case 115: 
                    if (((active0 & unchecked((long)0x40000000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(3, 54, 32);
                    }
                    return jjMoveStringLiteralDfa4_0(active0, unchecked((long)0x10300000L), active1, 0L);

                case 116: 
                    return jjMoveStringLiteralDfa4_0(active0, unchecked((long)0x14402000402000L), active1, 0L);

                case 117: 
                    return jjMoveStringLiteralDfa4_0(active0, unchecked((long)0x1000000000000L), active1, 0L);

                case 118: 
                    return jjMoveStringLiteralDfa4_0(active0, unchecked((long)0x200000000000L), active1, 0L);

                default: 
                    break;
                
            }
            return jjStartNfa_0(2, active0, active1);
        }
        
        /// <summary>
        /// Fifth-character step. From here on only active0 is carried. Every call onward passes it
        /// alone, and both the end-of-input call and the default fallback pass 0L for the second
        /// word. Only the empty-intersection fallback still uses old1.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa4_0(long old0, long active0, long old1, long active1) {
            if (((active0 &= old0) | (active1 &= old1)) == (long)0L)
            {
                return jjStartNfa_0(2, old0, old1);
            }
            try
            {
                curChar = input_stream.readChar();
            }
            catch (global::java.io.IOException)
            {
                // Input ended after four accepted characters; the last accepted index is 3, and 4
                // is returned.
                jjStopStringLiteralDfa_0(3, active0, 0L);
                return 4;
            }
            switch ((int)curChar)
            {
                
                case 97: 
                    return jjMoveStringLiteralDfa5_0(active0, unchecked((long)0x302000000000L));

                case 99: 
                    return jjMoveStringLiteralDfa5_0(active0, unchecked((long)0x10000000000000L));

                case 101: 
                    if (((active0 & unchecked((long)0x10000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(4, 28, 32);
                    }
                    else if (((active0 & unchecked((long)0x4000000000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(4, 62, 32);
                    }
                    return jjMoveStringLiteralDfa5_0(active0, unchecked((long)0x400800004000L));

                case 104: 
                    if (((active0 & unchecked((long)0x40000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(4, 18, 32);
                    }
                    return jjMoveStringLiteralDfa5_0(active0, unchecked((long)0x20000000000000L));

                case 105: 
                    return jjMoveStringLiteralDfa5_0(active0, unchecked((long)0x4800000400000L));

                case 107: 
                    if (((active0 & unchecked((long)0x8000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(4, 15, 32);
                    }
                    break;

                case 108: 
                    // Kind 29 is recorded at position 4 when it is open. Bits 25 and 30 go on,
                    // which is how input 100, 111, 117, 98, 108 keeps bit 25 alive into the next
                    // step.
                    if (((active0 & unchecked((long)0x20000000L))) != (long)0L) {
                        jjmatchedKind = 29;
                        jjmatchedPos = 4;
                    }
                    return jjMoveStringLiteralDfa5_0(active0, unchecked((long)0x42000000L));

                case 110: 
                    return jjMoveStringLiteralDfa5_0(active0, unchecked((long)0x8000000L));

                case 114: 
                    if (((active0 & unchecked((long)0x8000000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(4, 51, 32);
                    }
                    return jjMoveStringLiteralDfa5_0(active0, unchecked((long)0x1009000000000L));

                case 115: 
                    if (((active0 & unchecked((long)0x100000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(4, 20, 32);
                    }
                    return jjMoveStringLiteralDfa5_0(active0, unchecked((long)0x200000000000000L));

                case 116: 
                    if (((active0 & unchecked((long)0x200000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(4, 21, 32);
                    }
                    else if (((active0 & unchecked((long)0x80000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(4, 31, 32);
                    }
                    else if (((active0 & unchecked((long)0x2000000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(4, 49, 32);
                    }
                    return jjMoveStringLiteralDfa5_0(active0, unchecked((long)0x2000000000000000L));

                case 117: 
                    return jjMoveStringLiteralDfa5_0(active0, unchecked((long)0x800000L));

                case 118: 
                    return jjMoveStringLiteralDfa5_0(active0, unchecked((long)0x20000000000L));

                case 119: 
                    // Kind 55 is recorded at position 4 when it is open, while bit 56 stays a
                    // candidate for one more character.
                    if (((active0 & unchecked((long)0x80000000000000L))) != (long)0L) {
                        jjmatchedKind = 55;
                        jjmatchedPos = 4;
                    }
                    return jjMoveStringLiteralDfa5_0(active0, unchecked((long)0x100000000000000L));

                default: 
                    break;
                
            }
            return jjStartNfa_0(3, active0, 0L);
        }
        
        /// <summary>
        /// Sixth-character step over active0 only. The narrowing test also writes the intersection
        /// back into active0 for the switch below. Example: after codes 100, 111, 117, 98, 108 only
        /// bit 25 is open, so code 101 here completes kind 25 at position 5 and the NFA reads on
        /// from state 32.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa5_0(long old0, long active0) {
            if ((active0 &= old0) == (long)0L)
            {
                return jjStartNfa_0(3, old0, 0L);
            }
            try
            {
                curChar = input_stream.readChar();
            }
            catch (global::java.io.IOException)
            {
                // Input ended after five accepted characters, so index 4 is passed and 5 returned.
                jjStopStringLiteralDfa_0(4, active0, 0L);
                return 5;
            }
            switch ((int)curChar)
            {
                
                case 97: 
                    return jjMoveStringLiteralDfa6_0(active0, unchecked((long)0x6000L));

                case 99: 
                    if (((active0 & unchecked((long)0x800000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(5, 47, 32);
                    }
                    else if (((active0 & unchecked((long)0x4000000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(5, 50, 32);
                    }
                    return jjMoveStringLiteralDfa6_0(active0, unchecked((long)0x400000000000L));

                case 100: 
                    return jjMoveStringLiteralDfa6_0(active0, unchecked((long)0x8000000L));

                case 101: 
                    if (((active0 & unchecked((long)0x2000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(5, 25, 32);
                    }
                    else if (((active0 & unchecked((long)0x20000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(5, 41, 32);
                    }
                    break;

                case 102: 
                    return jjMoveStringLiteralDfa6_0(active0, unchecked((long)0x8000000000L));

                case 103: 
                    return jjMoveStringLiteralDfa6_0(active0, unchecked((long)0x100000000000L));

                case 104: 
                    if (((active0 & unchecked((long)0x10000000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(5, 52, 32);
                    }
                    break;

                case 105: 
                    return jjMoveStringLiteralDfa6_0(active0, unchecked((long)0x2200000000000000L));

                case 108: 
                    return jjMoveStringLiteralDfa6_0(active0, unchecked((long)0x40800000L));

                case 109: 
                    return jjMoveStringLiteralDfa6_0(active0, unchecked((long)0x800000000L));

                case 110: 
                    if (((active0 & unchecked((long)0x1000000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(5, 48, 32);
                    }
                    return jjMoveStringLiteralDfa6_0(active0, unchecked((long)0x2000400000L));

                case 114: 
                    return jjMoveStringLiteralDfa6_0(active0, unchecked((long)0x20000000000000L));

                case 115: 
                    if (((active0 & unchecked((long)0x100000000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(5, 56, 32);
                    }
                    break;

                case 116: 
                    if (((active0 & unchecked((long)0x1000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(5, 36, 32);
                    }
                    return jjMoveStringLiteralDfa6_0(active0, unchecked((long)0x200000000000L));

                default: 
                    break;
                
            }
            return jjStartNfa_0(4, active0, 0L);
        }
        
        /// <summary>
        /// Seventh-character step. The word literals it can complete are kinds 14, 23, 27, 30, 44
        /// and 45, each through jjStartNfaWithStates_0 with state 32. Other open candidates go on
        /// to the eighth character.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa6_0(long old0, long active0) {
            if ((active0 &= old0) == (long)0L)
            {
                return jjStartNfa_0(4, old0, 0L);
            }
            try
            {
                curChar = input_stream.readChar();
            }
            catch (global::java.io.IOException)
            {
                jjStopStringLiteralDfa_0(5, active0, 0L);
                return 6;
            }
            switch ((int)curChar)
            {
                
                case 97: 
                    return jjMoveStringLiteralDfa7_0(active0, unchecked((long)0x8000000000L));

                case 99: 
                    return jjMoveStringLiteralDfa7_0(active0, unchecked((long)0x2000002000L));

                case 101: 
                    if (((active0 & unchecked((long)0x100000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(6, 44, 32);
                    }
                    else if (((active0 & unchecked((long)0x200000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(6, 45, 32);
                    }
                    return jjMoveStringLiteralDfa7_0(active0, unchecked((long)0x200000800000000L));

                case 108: 
                    return jjMoveStringLiteralDfa7_0(active0, unchecked((long)0x2000000000000000L));

                case 110: 
                    if (((active0 & unchecked((long)0x4000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(6, 14, 32);
                    }
                    break;

                case 111: 
                    return jjMoveStringLiteralDfa7_0(active0, unchecked((long)0x20000000000000L));

                case 115: 
                    if (((active0 & unchecked((long)0x8000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(6, 27, 32);
                    }
                    break;

                case 116: 
                    if (((active0 & unchecked((long)0x800000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(6, 23, 32);
                    }
                    return jjMoveStringLiteralDfa7_0(active0, unchecked((long)0x400000000000L));

                case 117: 
                    return jjMoveStringLiteralDfa7_0(active0, unchecked((long)0x400000L));

                case 121: 
                    if (((active0 & unchecked((long)0x40000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(6, 30, 32);
                    }
                    break;

                default: 
                    break;
                
            }
            return jjStartNfa_0(5, active0, 0L);
        }
        
        /// <summary>
        /// Eighth-character step. It completes kind 22 or 61 on code 101, or kind 13 on code 116,
        /// and passes the rest to jjMoveStringLiteralDfa8_0.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa7_0(long old0, long active0) {
            if ((active0 &= old0) == (long)0L)
            {
                return jjStartNfa_0(5, old0, 0L);
            }
            try
            {
                curChar = input_stream.readChar();
            }
            catch (global::java.io.IOException)
            {
                jjStopStringLiteralDfa_0(6, active0, 0L);
                return 7;
            }
            switch ((int)curChar)
            {
                
                case 99: 
                    return jjMoveStringLiteralDfa8_0(active0, unchecked((long)0x8000000000L));

                case 101: 
                    if (((active0 & unchecked((long)0x400000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(7, 22, 32);
                    }
                    else if (((active0 & unchecked((long)0x2000000000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(7, 61, 32);
                    }
                    return jjMoveStringLiteralDfa8_0(active0, unchecked((long)0x402000000000L));

                case 110: 
                    return jjMoveStringLiteralDfa8_0(active0, unchecked((long)0x220000800000000L));

                case 116: 
                    if (((active0 & unchecked((long)0x2000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(7, 13, 32);
                    }
                    break;

                default: 
                    break;
                
            }
            return jjStartNfa_0(6, active0, 0L);
        }
        
        /// <summary>
        /// Ninth-character step. It completes kind 46, 39 or 57; bits 53, 37 and 35 can still
        /// continue.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa8_0(long old0, long active0) {
            if ((active0 &= old0) == (long)0L)
            {
                return jjStartNfa_0(6, old0, 0L);
            }
            try
            {
                curChar = input_stream.readChar();
            }
            catch (global::java.io.IOException)
            {
                jjStopStringLiteralDfa_0(7, active0, 0L);
                return 8;
            }
            switch ((int)curChar)
            {
                
                case 100: 
                    if (((active0 & unchecked((long)0x400000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(8, 46, 32);
                    }
                    break;

                case 101: 
                    if (((active0 & unchecked((long)0x8000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(8, 39, 32);
                    }
                    break;

                case 105: 
                    return jjMoveStringLiteralDfa9_0(active0, unchecked((long)0x20000000000000L));

                case 111: 
                    return jjMoveStringLiteralDfa9_0(active0, unchecked((long)0x2000000000L));

                case 116: 
                    if (((active0 & unchecked((long)0x200000000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(8, 57, 32);
                    }
                    return jjMoveStringLiteralDfa9_0(active0, unchecked((long)0x800000000L));

                default: 
                    break;
                
            }
            return jjStartNfa_0(7, active0, 0L);
        }
        
        /// <summary>
        /// Tenth-character step. It completes kind 37 or 35, and only bit 53 can continue, on code
        /// 122.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa9_0(long old0, long active0) {
            if ((active0 &= old0) == (long)0L)
            {
                return jjStartNfa_0(7, old0, 0L);
            }
            try
            {
                curChar = input_stream.readChar();
            }
            catch (global::java.io.IOException)
            {
                jjStopStringLiteralDfa_0(8, active0, 0L);
                return 9;
            }
            switch ((int)curChar)
            {
                
                case 102: 
                    if (((active0 & unchecked((long)0x2000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(9, 37, 32);
                    }
                    break;

                case 115: 
                    if (((active0 & unchecked((long)0x800000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(9, 35, 32);
                    }
                    break;

                case 122: 
                    return jjMoveStringLiteralDfa10_0(active0, unchecked((long)0x20000000000000L));

                default: 
                    break;
                
            }
            return jjStartNfa_0(8, active0, 0L);
        }
        
        /// <summary>
        /// Eleventh-character step. Bit 53 is the only possible candidate, and it continues only on
        /// code 101.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa10_0(long old0, long active0) {
            if ((active0 &= old0) == (long)0L)
            {
                return jjStartNfa_0(8, old0, 0L);
            }
            try
            {
                curChar = input_stream.readChar();
            }
            catch (global::java.io.IOException)
            {
                jjStopStringLiteralDfa_0(9, active0, 0L);
                return 10;
            }
            switch ((int)curChar)
            {
                
                case 101: 
                    return jjMoveStringLiteralDfa11_0(active0, unchecked((long)0x20000000000000L));

                default: 
                    break;
                
            }
            return jjStartNfa_0(9, active0, 0L);
        }
        
        /// <summary>
        /// Twelfth and last step of the chain: code 100 completes kind 53. Any other character
        /// resumes the NFA with index 10 as the last accepted character.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa11_0(long old0, long active0) {
            if ((active0 &= old0) == (long)0L)
            {
                return jjStartNfa_0(9, old0, 0L);
            }
            try
            {
                curChar = input_stream.readChar();
            }
            catch (global::java.io.IOException)
            {
                // Input ended after eleven accepted characters; the last accepted index is 10.
                jjStopStringLiteralDfa_0(10, active0, 0L);
                return 11;
            }
            switch ((int)curChar)
            {
                
                case 100: 
                    if (((active0 & unchecked((long)0x20000000000000L))) != (long)0L) {
                        return jjStartNfaWithStates_0(11, 53, 32);
                    }
                    break;

                default: 
                    break;
                
            }
            return jjStartNfa_0(10, active0, 0L);
        }
        
        /// <summary>
        /// Adds state to jjstateSet unless it was already added in the current round. The stamp in
        /// jjrounds makes this check constant-time, with no search of jjstateSet. Example: with
        /// jjround 5, the first call for state 9 stores it and sets jjrounds[9] to 5, and a second
        /// call in the same round does nothing.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private void jjCheckNAdd(int state) {
            if (jjrounds[state] != jjround)
            {
                jjstateSet[jjnewStateCnt++] = state;
                jjrounds[state] = jjround;
            }
        }
        
        /// <summary>
        /// Copies jjnextStates[start] through jjnextStates[end], both inclusive, into jjstateSet.
        /// It skips the round check that jjCheckNAdd applies. The do-while runs its body before
        /// testing, so start equal to end adds exactly one state.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private void jjAddStates(int start, int end) {
            do 
            {
                jjstateSet[jjnewStateCnt++] = jjnextStates[start];
            } while (start++ != end);
        }
        
        /// <summary>
        /// Two explicit state numbers, each passed through the round check of jjCheckNAdd.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private void jjCheckNAddTwoStates(int state1, int state2) {
            jjCheckNAdd(state1);
            jjCheckNAdd(state2);
        }
        
        /// <summary>
        /// Same inclusive range walk as jjAddStates, but each state goes through jjCheckNAdd, so it
        /// is added at most once per round.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private void jjCheckNAddStates(int start, int end) {
            do 
            {
                jjCheckNAdd(jjnextStates[start]);
            } while (start++ != end);
        }
        
        /// <summary>
        /// Adds the two states stored at jjnextStates[start] and jjnextStates[start + 1]. Start 0
        /// gives states 35 and 36.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private void jjCheckNAddStates(int start) {
            jjCheckNAdd(jjnextStates[start]);
            jjCheckNAdd(jjnextStates[start + 1]);
        }
        
        /// <summary>
        /// Literal step for lexical state 3. Only code 42 starts a candidate, kind 11, which
        /// jjnewLexState maps back to state 0. Any other character returns 1 without recording a
        /// kind.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa0_3() {
            switch ((int)curChar)
            {
                
                case 42: 
                    return jjMoveStringLiteralDfa1_3(unchecked((long)0x800L));

                default: 
                    return 1;
                
            }
        }
        
        /// <summary>
        /// After code 42, a following code 47 completes kind 11 and returns 2. If input ends, 1 is
        /// returned. Any other character returns 2 with no kind recorded, counting both characters
        /// as read.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa1_3(long active0) {
            try
            {
                curChar = input_stream.readChar();
            }
            catch (global::java.io.IOException)
            {
                return 1;
            }
            switch ((int)curChar)
            {
                
                case 47: 
                    if (((active0 & unchecked((long)0x800L))) != (long)0L) {
                        return jjStopAtPos(1, 11);
                    }
                    else 
                    {
                        break;
                    }

                default: 
                    return 2;
                
            }
            return 2;
        }
        
        /// <summary>
        /// State 1 has no string literals, so scanning goes straight to NFA start state 0 at
        /// position 0.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa0_1() {
            return jjMoveNfa_1(0, 0);
        }
        
        /// <summary>
        /// Same shape as jjMoveStringLiteralDfa0_3, but for state 2 and kind 10, which
        /// jjnewLexState also maps back to state 0.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa0_2() {
            switch ((int)curChar)
            {
                
                case 42: 
                    return jjMoveStringLiteralDfa1_2(unchecked((long)0x400L));

                default: 
                    return 1;
                
            }
        }
        
        /// <summary>
        /// After code 42, code 47 completes kind 10 and returns 2, end of input returns 1, and any
        /// other character returns 2 with nothing recorded.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private int jjMoveStringLiteralDfa1_2(long active0) {
            try
            {
                curChar = input_stream.readChar();
            }
            catch (global::java.io.IOException)
            {
                return 1;
            }
            switch ((int)curChar)
            {
                
                case 47: 
                    if (((active0 & unchecked((long)0x400L))) != (long)0L) {
                        return jjStopAtPos(1, 10);
                    }
                    else 
                    {
                        break;
                    }

                default: 
                    return 2;
                
            }
            return 2;
        }
        
        /// <summary>
        /// Returns whether one word of a table shares a bit with a mask, with the table chosen by
        /// hiByte. For hiByte 0 it tests word i2 of jjbitVec2 against l2; for any other value it
        /// tests word i1 of jjbitVec0 against l1. The caller supplies all four index and mask
        /// arguments.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x1a)]
        private static bool jjCanMove_0(int hiByte, int i1, int i2, long l1, long l2) {
            switch (hiByte)
            {
                
                case 0: 
                    return ((jjbitVec2[i2] & (long)l2) != (long)0L);

                default: 
                    if ((jjbitVec0[i1] & (long)l1) != (long)0L) {
                        return true;
                    }
                    return false;
                
            }
        }
        
        /// <summary>
        /// Same test with more tables. hiByte 0, 48, 49, 51 and 61 each select their own table,
        /// indexed by i2 and masked with l2. Every other hiByte falls back to word i1 of jjbitVec3
        /// masked with l1.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x1a)]
        private static bool jjCanMove_1(int hiByte, int i1, int i2, long l1, long l2) {
            switch (hiByte)
            {
                
                case 0: 
                    return ((jjbitVec4[i2] & (long)l2) != (long)0L);

                case 48: 
                    return ((jjbitVec5[i2] & (long)l2) != (long)0L);

                case 49: 
                    return ((jjbitVec6[i2] & (long)l2) != (long)0L);

                case 51: 
                    return ((jjbitVec7[i2] & (long)l2) != (long)0L);

                case 61: 
                    return ((jjbitVec8[i2] & (long)l2) != (long)0L);

                default: 
                    if ((jjbitVec3[i1] & (long)l1) != (long)0L) {
                        return true;
                    }
                    return false;
                
            }
        }

        /// <summary>
        /// Stores the stream; the lexical state stays at its initial value 0.
        /// </summary>
        public JavaParserTokenManager(JavaCharStream stream) {
            input_stream = stream;
        }
        
        /// <summary>
        /// Starts in the given lexical state. SwitchTo throws JavaTokenMgrError for a value outside
        /// 0 to 3, so construction fails in that case.
        /// </summary>
        public JavaParserTokenManager(JavaCharStream stream, int lexState) : 
                this(stream) {
            SwitchTo(lexState);
        }
        
        /// <summary>
        /// Reuses this instance for a new stream. It clears the match position and the pending
        /// state count, returns to defaultLexState, and resets the round stamps.
        /// </summary>
        public virtual void  ReInit(JavaCharStream stream) {
            jjmatchedPos = jjnewStateCnt = 0;
            curLexState = defaultLexState;
            input_stream = stream;
            ReInitRounds();
        }
        
        /// <summary>
        /// Sets jjround to int.MinValue + 1 and every jjrounds entry to int.MinValue. No stamp then
        /// equals the current round, so jjCheckNAdd accepts each state once in the first round.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x12)]
        private void  ReInitRounds() {
            int i;
            jjround = unchecked((int)unchecked((int)0x80000001));
            for (i = 52; i-- > 0; )
                jjrounds[i] = unchecked((int)unchecked((int)0x80000000));
        }
        
        /// <summary>
        /// Full reset first, then the state switch. An invalid lexState throws after the reset has
        /// already replaced the stream and state.
        /// </summary>
        public virtual void  ReInit(JavaCharStream stream, int lexState) {
            ReInit(stream);
            SwitchTo(lexState);
        }
        
        /// <summary>
        /// Accepts 0 to 3, one value per entry of lexStateNames. Anything else throws
        /// JavaTokenMgrError with INVALID_LEXICAL_STATE, and curLexState keeps its previous value.
        /// </summary>
        public virtual void  SwitchTo(int lexState) {
            if (lexState >= 4 || lexState < 0)
                throw new JavaTokenMgrError("Error: Ignoring invalid lexical state : " + lexState + ". State unchanged.", JavaTokenMgrError.INVALID_LEXICAL_STATE);
            else
                curLexState = lexState;
        }

        /// <summary>
        /// Builds the token for the kind in jjmatchedKind. Its text comes from jjstrLiteralImages
        /// when that kind has a non-null entry, and from input_stream.GetImage otherwise. Its begin
        /// and end line and column are taken from the stream.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x4)]
        public virtual com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.JavaToken jjFillToken() {
            com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.JavaToken t;
            string curTokenImage;
            t = com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.JavaToken.newToken(jjmatchedKind);
            t.kind = jjmatchedKind;
            curTokenImage = jjstrLiteralImages[jjmatchedKind];
            if (((object) curTokenImage) == null)
                t.image = input_stream.GetImage();
            else
                t.image = curTokenImage;
            // All four positions are the stream's own record for the current token, read after the
            // image is chosen.
            t.beginLine = input_stream.getBeginLine();
            t.beginColumn = input_stream.getBeginColumn();
            t.endLine = input_stream.getEndLine();
            t.endColumn = input_stream.getEndColumn();
            return t;
        }

        /// <summary>
        /// No kind has an action here: the switch has only a default case, so nothing happens for
        /// any kind and matchedToken is not used.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x0)]
        public virtual void SkipLexicalActions(com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.JavaToken matchedToken) {
            switch (jjmatchedKind)
            {
                
                default: 
                    break;
                
            }
        }

        /// <summary>
        /// Adds the latest match length to jjimageLen before dispatching on the kind. Kind 7 is the
        /// only kind with an action.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x0)]
        public virtual void MoreLexicalActions() {
            // Example: jjmatchedPos 2 gives lengthOfMatch 3, and jjimageLen grows by 3.
            jjimageLen += (lengthOfMatch = jjmatchedPos + 1);
            switch (jjmatchedKind)
            {
                
                case 7: 
                     {
                        // GetSuffix(jjimageLen) supplies the characters matched since the last
                        // reset. The first use creates image from them, and later uses append to
                        // it.
                        if (image == null)
                            image = new global::java.lang.StringBuffer(new string(input_stream.GetSuffix(jjimageLen)));
                        else
                            image.append(input_stream.GetSuffix(jjimageLen));
                        // With jjimageLen back at 0, the next kind 7 action copies only characters
                        // matched after this one.
                        jjimageLen = 0;
                        // Hands the last matched character back to the stream, so the next read
                        // delivers it again.
                        input_stream.backup(1);
                        break;
                    }  
                
                default: 
                    break;
                
            }
        }

        /// <summary>
        /// Public replacement for object.MemberwiseClone. It calls ObjectImpl.clone(this), then
        /// returns the shallow copy made by base.MemberwiseClone. The copy therefore shares
        /// input_stream, image, debugStream and the jjrounds and jjstateSet arrays with the
        /// original.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x408005)]
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public virtual object MemberwiseClone() {
            ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }

        /// <summary>
        /// The text comes from ObjectImpl.jloToString, not from any field of this class.
        /// </summary>
        [com.ms.vjsharp.cor.JavaFlags(0x408001)]
        public override string ToString() {
            return ObjectImpl.jloToString(this);
        }
    }
}
