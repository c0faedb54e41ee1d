#pragma warning disable 108
#pragma warning disable 114
#pragma warning disable 219

using System;
using com.ms.vjsharp.lang;
using System.Runtime.CompilerServices;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser{
    using Token = com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.JavaToken;
    public class ParseException : global::java.lang.Exception
    {
        // This variable determines which constructor was used when creating
        // this object and thereby affects the semantics of the
        // "getMessage" method (see below).
        [com.ms.vjsharp.cor.JavaFlags(4)]
        public bool specialConstructor;

        // This is the last token that has been consumed successfully.  If
        // this object has been created due to a parse error, the token
        // followng this token will (therefore) be the first error token.
        public Token currentToken;

        // Each entry in this array is an array of integers.  Each array
        // of integers represents a sequence of tokens (by their ordinal
        // values) that is expected at this point of the parse.
        public int[][] expectedTokenSequences;

        // This is a reference to the "tokenImage" array of the generated
        // parser within which the parse error occurred.  This array is
        // defined in the generated ...Constants interface.
        public System.String[] tokenImage;

        // The end of line string for this machine.
        [com.ms.vjsharp.cor.JavaFlags(4)]
        public System.String eol;

        public ParseException()
        {
                eol = global::java.lang.System.getProperty("line.separator", "\n");
                specialConstructor = false;
        }

        // This method has the standard behavior when this object has been
        // created using the standard constructors.  Otherwise, it uses
        // "currentToken" and "expectedTokenSequences" to generate a parse
        // error message and returns it.  If this object has been created
        // due to a parse error, and you do not catch it (it gets thrown
        // from the parser) the correct error message
        // gets displayed.
        public override System.String getMessage()
        {
                if (!specialConstructor)
                {
                    // Plain constructors produce the ordinary exception message. Only the parser's
                    // three-argument constructor builds the detailed text below.
                    return base.getMessage();
                }
                System.String expected = "";
                int maxSize = 0;
                for (int i = 0; i < expectedTokenSequences.Length; i++)
                {
                    if (maxSize < expectedTokenSequences[i].Length)
                        maxSize = expectedTokenSequences[i].Length;
                    for (int j = 0; j < expectedTokenSequences[i].Length; j++)
                        expected = expected + tokenImage[expectedTokenSequences[i][j]] + " ";
                    // A sequence that does not end in kind 0 (end of input) may continue, so it is
                    // marked with "...".
                    if (expectedTokenSequences[i][expectedTokenSequences[i].Length - 1] != 0)
                        expected = expected + "...";
                    expected = expected + eol + "    ";
                }
                System.String retval =  "Encountered \"";
                Token tok = currentToken.next;
                // Shows as many tokens after the last good one as the longest expected sequence
                // has, and stops early at end of input.
                for (int i = 0; i < maxSize; i++)
			    {
                    if (i != 0)
                        retval = retval + " ";
                    if (tok.kind == 0)
                    {
                        retval = retval + tokenImage[0];
                        break;
                    }
                    retval = retval + add_escapes(tok.image);
                    tok = tok.next;
			    }
                // The position reported is that of the first token after currentToken, which is
                // where the error starts.
                retval = retval + "\" at line " + currentToken.next.beginLine + ", column " + currentToken.next.beginColumn;
                retval = retval + "." + eol;
                if (expectedTokenSequences.Length == 1)
                {
                    retval = retval + "Was expecting:" + eol + "    ";
                }
                else
                {
                    retval = retval + "Was expecting one of:" + eol + "    ";
                }
                retval = retval + expected;
                return retval;
        }

        // Used to convert raw characters to their escaped version
        // when these raw version cannot be used as part of an ASCII
        // string literal.
        [com.ms.vjsharp.cor.JavaFlags(4)]
        public virtual System.String add_escapes(System.String str)
        {
                global::java.lang.StringBuffer retval = new global::java.lang.StringBuffer();
                for (int i = 0; i < str.Length; i++)
                {
                    switch (str[i])
                    {
                        
                        // Null characters are dropped from the output altogether.
                        case '\0':
                            continue;

                        
                        case '\b':
                            retval.append("\\b");
                            continue;

                        
                        case '\t':
                            retval.append("\\t");
                            continue;

                        
                        case '\n':
                            retval.append("\\n");
                            continue;

                        
                        case '\f':
                            retval.append("\\f");
                            continue;

                        
                        case '\r':
                            retval.append("\\r");
                            continue;

                        
                        case '\"':
                            retval.append("\\\"");
                            continue;

                        
                        case '\'':
                            retval.append("\\\'");
                            continue;

                        
                        case '\\':
                            retval.append("\\\\");
                            continue;

                        
                        default: 
                            char ch = str[i];
                            if (ch < 0x20 || ch > 0x7e)
                            {
                                System.String s =
                                    "0000" + global::java.lang.Integer.toString(ch, 0x10);
								retval.append("\\u" + s.Substring(s.Length - 4));

                            }
                            else
                            {
                                retval.append(ch);
                            }
                            continue;

                        
                    }
                }
                return retval.ToString();
        }

        public ParseException(Token currentTokenVal, int[][] expectedTokenSequencesVal, System.String[] tokenImageVal):base("")
        {
                eol = global::java.lang.System.getProperty("line.separator", "\n");
                // This constructor turns on the detailed getMessage text. The base message is
                // empty because getMessage builds the message itself.
                specialConstructor = true;
                currentToken = currentTokenVal;
                expectedTokenSequences = expectedTokenSequencesVal;
                tokenImage = tokenImageVal;
        }
        /// <summary> The following constructors are for use by you for whatever
        /// purpose you can think of.  Constructing the exception in this
        /// manner makes the exception behave in the normal way - i.e., as
        /// documented in the class "Throwable".  The fields "currentToken",
        /// "expectedTokenSequences", and "tokenImage" do not contain
        /// relevant information.  The JavaCC generated code does not use
        /// these constructors.
        /// </summary>
        public ParseException(System.String message):base(message)
        {
            eol = global::java.lang.System.getProperty("line.separator", "\n");
            specialConstructor = false;
        }

        [com.ms.vjsharp.cor.JavaFlags(4227077)]
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public override object MemberwiseClone() 
        {
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
        }
    }
}
