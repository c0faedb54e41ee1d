/*
 * Recursive-descent parser that reads a Javadoc comment as a token stream and writes into a
 * CommentResult. javadocComment expects a kind-6 token, then the body, then the tags, then the
 * comment end, and finally a kind-0 token. Tokens already read form a linked chain through
 * Token.next, starting at token. Both consuming and speculative lookahead walk this chain and
 * fetch from token_source only at its end. Lookahead runs in the jj_3_* routines, which move
 * jj_scanpos without consuming anything. jj_save records each lookahead attempt in jj_2_rtns so
 * jj_rescan_token can replay it later to collect expected tokens. ReInit must be called before
 * parsing new text.
 */
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser
{
    using Token = com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.JavaToken;
	[JavaInterfaces( "2;com/quavanex/catjwsinfra/catjwsitools/frontend/javadoc/parser/IJavadocParser;com/quavanex/catjwsinfra/catjwsitools/frontend/javadoc/parser/JavadocParserConstants;")]
	public partial class JavadocParser : IJavadocParser, JavadocParserConstants
	{
		/// <summary>
		/// Supplies tokens on demand. jj_input_stream is the character source it reads from, and it
		/// stays null when the parser is built from a token manager.
		/// </summary>
		public JavadocParserTokenManager token_source;
		[JavaFlags(0)]
		public SimpleCharStream jj_input_stream;
		/// <summary>
		/// The last consumed token. Its next links hold tokens that have been read ahead but not
		/// yet consumed, so no token is fetched from token_source twice.
		/// </summary>
		public Token token;
		public Token jj_nt;
		/// <summary>
		/// Kind of the token after token. -1 means not yet known, and every consume resets it so
		/// jj_ntk looks again.
		/// </summary>
		private int jj_ntk_kind;
		/// <summary>
		/// During a scan, jj_scanpos is the token being tested and jj_lastpos the farthest token
		/// reached so far. jj_la is the remaining lookahead budget.
		/// </summary>
		private Token jj_scanpos;
		private Token jj_lastpos;
		private int jj_la;
		public bool lookingAhead;
		private bool jj_semLA;
		/// <summary>
		/// Counts tokens consumed. Each jj_la1 slot stores the jj_gen at which its choice point
		/// fell through.
		/// </summary>
		private int jj_gen;
		private readonly int[] jj_la1 = new int[7];
		private static int[] jj_la1_0_values;
		/// <summary>
		/// Three chains, one per lookahead routine in the order jj_3_1, jj_3_2, jj_3_3, recording
		/// where each was tried and how far it got.
		/// </summary>
		private readonly JavadocParser.JJCalls[] jj_2_rtns = new JavadocParser.JJCalls[3];
		private bool jj_rescan;
		/// <summary>
		/// Counts successful consumes since the last cleanup of the jj_2_rtns chains.
		/// </summary>
		private int jj_gc;
		/// <summary>
		/// A single reusable instance, thrown to cut a scan short once the budget runs out with
		/// every token matched.
		/// </summary>
		private readonly JavadocParser.LookaheadSuccess jj_ls = new JavadocParser.LookaheadSuccess();
		/// <summary>
		/// Distinct expected-kind sequences collected during a rescan. jj_lasttokens is the
		/// sequence being built, at most 100 entries long, with jj_endpos as its length. jj_kind is
		/// the kind a failed consume wanted, and -1 means none.
		/// </summary>
		private global::java.util.Vector jj_expentries = new global::java.util.Vector();
		private int[] jj_expentry;
		private int jj_kind;
		private int[] jj_lasttokens;
		private int jj_endpos;
		
		/// <summary>
		/// Starts on empty input. Real text is supplied later through ReInit, as CommentModel does.
		/// </summary>
		[JavaFlags(0)]
		public JavadocParser():this(new global::java.io.StringReader(""))
		{
		}
		
		[JavaFlags(0x11)]
		[JavaThrownExceptions( "1;com/quavanex/catjwsinfra/catjwsitools/frontend/javadoc/parser/ParseException;")]
		public void  javadocComment(CommentResult result)
		{
			commentStart();
			body(result);
			tags(result);
			commentEnd();
			jj_consume_token(0);
		}
		
		[JavaThrownExceptions( "1;com/quavanex/catjwsinfra/catjwsitools/frontend/javadoc/parser/ParseException;")]
		[JavaFlags(0x11)]
		public void  commentStart()
		{
			jj_consume_token(6);
		}
		
		[JavaFlags(0x11)]
		[JavaThrownExceptions( "1;com/quavanex/catjwsinfra/catjwsitools/frontend/javadoc/parser/ParseException;")]
		public void  body(CommentResult result)
		{
			// Tokens from every line go into one buffer. A space is added only when the buffer is
			// already non-empty, so kind-15 tokens "Returns", "the" followed by a later line with
			// "value" give "Returns the value": no leading space, and line breaks become single
			// spaces.
			var description = new global::java.lang.StringBuffer();
			int jj_ntk_save = jj_ntk_kind;
			// The first line is optional. When the next kind is not 15, this choice point's
			// fall-through is recorded in jj_la1[0] and parsing goes straight to moreLines.
			if (((jj_ntk_save == - 1)?jj_ntk():jj_ntk_save) == 15)
			{
				firstLine(description);
			}
			else
			{
				jj_la1[0] = jj_gen;
			}
			moreLines(description);
			// A null result still lets the text be checked without storing anything. When there is
			// no text, the description is set to an empty string, not null.
			if (result != null)
				result.setDescription(description.ToString());
		}
		
		[JavaFlags(0x11)]
		[JavaThrownExceptions( "1;com/quavanex/catjwsinfra/catjwsitools/frontend/javadoc/parser/ParseException;")]
		public void  firstLine(global::java.lang.StringBuffer description)
		{
			// Consumes before it tests, so at least one kind-15 token is required. It keeps going
			// while the next token is also kind 15.
			for (; ; )
			{
				Token t = jj_consume_token(15);
				if (description.length() > 0)
					description.append(" ");
				description.append(t.image);
				int jj_ntk_save = jj_ntk_kind;
				if (((jj_ntk_save == - 1)?jj_ntk():jj_ntk_save) == 15)
				{
				}
				else
				{
					jj_la1[1] = jj_gen;
					break;
				}
			}
		}
		
		[JavaFlags(0x11)]
		[JavaThrownExceptions( "1;com/quavanex/catjwsinfra/catjwsitools/frontend/javadoc/parser/ParseException;")]
		public void  moreLines(global::java.lang.StringBuffer description)
		{
			// Loops while jj_3_1 sees kind 4, any number of kind 5, and then either kind 15 or
			// another kind 4. A line followed by a tag token or by the closing sequence ends the
			// loop. With a budget of Int32.MaxValue the scan effectively never runs out of
			// lookahead.
			while (jj_2_1(System.Int32.MaxValue))
			{
				nextLine(description);
			}
		}
		
		[JavaFlags(0x11)]
		[JavaThrownExceptions( "1;com/quavanex/catjwsinfra/catjwsitools/frontend/javadoc/parser/ParseException;")]
		public void  nextLine(global::java.lang.StringBuffer description)
		{
			// A continuation line is one kind-4 token, zero or more kind-5 tokens, and then the
			// line text.
			jj_consume_token(4);
			for (; ; )
			{
				int jj_ntk_save = jj_ntk_kind;
				if (((jj_ntk_save == - 1)?jj_ntk():jj_ntk_save) == 5)
				{
				}
				else
				{
					jj_la1[2] = jj_gen;
					break;
				}
				jj_consume_token(5);
			}
			line(description);
		}
		
		[JavaFlags(0x11)]
		[JavaThrownExceptions( "1;com/quavanex/catjwsinfra/catjwsitools/frontend/javadoc/parser/ParseException;")]
		public void  line(global::java.lang.StringBuffer description)
		{
			// Accepts zero kind-15 tokens, so an empty line adds nothing and never doubles a
			// space.
			for (; ; )
			{
				Token t;
				int jj_ntk_save = jj_ntk_kind;
				if (((jj_ntk_save == - 1)?jj_ntk():jj_ntk_save) == 15)
				{
				}
				else
				{
					jj_la1[3] = jj_gen;
					break;
				}
				t = jj_consume_token(15);
				if (description.length() > 0)
					description.append(" ");
				description.append(t.image);
			}
		}
		
		[JavaFlags(0x11)]
		[JavaThrownExceptions( "1;com/quavanex/catjwsinfra/catjwsitools/frontend/javadoc/parser/ParseException;")]
		public void  tags(CommentResult result)
		{
			// Each round needs jj_3_2 to see kind 4, any kind-5 tokens, and one of kinds 8 through
			// 14 before tag runs.
			while (jj_2_2(System.Int32.MaxValue))
			{
				tag(result);
			}
		}
		
		[JavaFlags(0x11)]
		[JavaThrownExceptions( "1;com/quavanex/catjwsinfra/catjwsitools/frontend/javadoc/parser/ParseException;")]
		public void  commentEnd()
		{
			// The kind-4 token is consumed only if jj_3_3 confirms that kind-5 tokens and a kind-7
			// token follow it. Otherwise the comment may close without it.
			if (jj_2_3(System.Int32.MaxValue))
				jj_consume_token(4);
			for (; ; )
			{
				int jj_ntk_save = jj_ntk_kind;
				if (((jj_ntk_save == - 1)?jj_ntk():jj_ntk_save) == 5)
				{
				}
				else
				{
					jj_la1[6] = jj_gen;
					break;
				}
				jj_consume_token(5);
			}
			jj_consume_token(7);
		}
		
		/// <summary>
		/// Starts a scan at the current token with budget xla. jj_3_1 returns true on mismatch, so
		/// its result is negated. A LookaheadSuccess means the budget ran out with everything
		/// matched, which also counts as success. The finally block calls jj_save even when the
		/// scan unwinds by exception.
		/// </summary>
		[JavaFlags(0x12)]
		private bool jj_2_1(int xla)
		{
			jj_la = xla; jj_lastpos = jj_scanpos = token;
			try
			{
				return !jj_3_1();
			}
			catch (JavadocParser.LookaheadSuccess)
			{
				return true;
			}
			finally
			{
				jj_save(0, xla);
			}
		}
		
		/// <summary>
		/// Same pattern as jj_2_1, for the tag lookahead jj_3_2, recorded in slot 1.
		/// </summary>
		[JavaFlags(0x12)]
		private bool jj_2_2(int xla)
		{
			jj_la = xla; jj_lastpos = jj_scanpos = token;
			try
			{
				return !jj_3_2();
			}
			catch (JavadocParser.LookaheadSuccess)
			{
				return true;
			}
			finally
			{
				jj_save(1, xla);
			}
		}
		
		/// <summary>
		/// Same pattern again, for the comment-end lookahead jj_3_3, recorded in slot 2.
		/// </summary>
		[JavaFlags(0x12)]
		private bool jj_2_3(int xla)
		{
			jj_la = xla; jj_lastpos = jj_scanpos = token;
			try
			{
				return !jj_3_3();
			}
			catch (JavadocParser.LookaheadSuccess)
			{
				return true;
			}
			finally
			{
				jj_save(2, xla);
			}
		}
		
		/// <summary>
		/// Scan routines return true for "does not match". xsp saves the scan position so a failed
		/// optional token can be rewound before the next try.
		/// </summary>
		[JavaFlags(0x12)]
		private bool jj_3_1()
		{
			Token xsp;
			if (jj_scan_token(4))
				return true;
			while (true)
			{
				xsp = jj_scanpos;
				if (jj_scan_token(5))
				{
					jj_scanpos = xsp;
					break;
				}
			}
			// After kind 4 and any kind-5 tokens, a kind 15 matches. Failing that, the position is
			// rewound and a second kind 4 is tried, which accepts an empty line followed by
			// another line.
			xsp = jj_scanpos;
			if (jj_scan_token(15))
			{
				jj_scanpos = xsp;
				if (jj_scan_token(4))
					return true;
			}
			return false;
		}
		
		/// <summary>
		/// Matches only kind 4, then any kind-5 tokens, then kind 7.
		/// </summary>
		[JavaFlags(0x12)]
		private bool jj_3_3()
		{
			if (jj_scan_token(4))
				return true;
			while (true)
			{
				Token xsp = jj_scanpos;
				if (jj_scan_token(5))
				{
					jj_scanpos = xsp;
					break;
				}
			}
			if (jj_scan_token(7))
				return true;
			return false;
		}
		
		[JavaFlags(0x12)]
		private bool jj_3_2()
		{
			Token xsp;
			if (jj_scan_token(4))
				return true;
			while (true)
			{
				xsp = jj_scanpos;
				if (jj_scan_token(5))
				{
					jj_scanpos = xsp;
					break;
				}
			}
			// Kinds 8 to 14 are tried one by one, each from the same saved position. Only when all
			// seven fail does the scan report a mismatch.
			xsp = jj_scanpos;
			if (jj_scan_token(8))
			{
				jj_scanpos = xsp;
				if (jj_scan_token(9))
				{
					jj_scanpos = xsp;
					if (jj_scan_token(10))
					{
						jj_scanpos = xsp;
						if (jj_scan_token(11))
						{
							jj_scanpos = xsp;
							if (jj_scan_token(12))
							{
								jj_scanpos = xsp;
								if (jj_scan_token(13))
								{
									jj_scanpos = xsp;
									if (jj_scan_token(14))
										return true;
								}
							}
						}
					}
				}
			}
			return false;
		}
		
		/// <summary>
		/// Fills the static table with one value per choice point, seven in all, matching the size
		/// of jj_la1.
		/// </summary>
		private static void  jj_la1_0()
		{
			jj_la1_0_values = new int[]{0x8000, 0x8000, 0x20, 0x8000, 0x20, 0x7f00, 0x20};
		}
		
		/// <summary>
		/// Every constructor sets up the same starting state: an empty Token as the head of the
		/// chain, all jj_la1 slots at -1, and one empty JJCalls per lookahead slot.
		/// </summary>
		public JavadocParser(global::java.io.InputStream stream)
		{
			lookingAhead = false;
			{
				jj_kind = - 1;
				jj_lasttokens = new int[100];
				jj_input_stream = new SimpleCharStream(stream, 1, 1);
				token_source = new JavadocParserTokenManager(jj_input_stream);
				token = new Token();
				jj_ntk_kind = - 1;
				jj_gen = 0;
				for (int i = 0; i < 7; i++)
					jj_la1[i] = - 1;
				for (int i = 0; i < jj_2_rtns.Length; i++)
					jj_2_rtns[i] = new JavadocParser.JJCalls();
			}
		}
		
		/// <summary>
		/// Points the existing stream and token manager at new input and clears the token chain,
		/// the choice records and the lookahead history.
		/// </summary>
		public virtual void  ReInit(global::java.io.InputStream stream)
		{
			jj_input_stream.ReInit(stream, 1, 1);
			token_source.ReInit(jj_input_stream);
			token = new Token();
			jj_ntk_kind = - 1;
			jj_gen = 0;
			for (int i = 0; i < 7; i++)
				jj_la1[i] = - 1;
			for (int i = 0; i < jj_2_rtns.Length; i++)
				jj_2_rtns[i] = new JavadocParser.JJCalls();
		}
		
		public JavadocParser(global::java.io.Reader stream)
		{
			lookingAhead = false;
			{
				jj_kind = - 1;
				jj_lasttokens = new int[100];
				jj_input_stream = new SimpleCharStream(stream, 1, 1);
				token_source = new JavadocParserTokenManager(jj_input_stream);
				token = new Token();
				jj_ntk_kind = - 1;
				jj_gen = 0;
				for (int i = 0; i < 7; i++)
					jj_la1[i] = - 1;
				for (int i = 0; i < jj_2_rtns.Length; i++)
					jj_2_rtns[i] = new JavadocParser.JJCalls();
			}
		}
		
		public virtual void  ReInit(global::java.io.Reader stream)
		{
			jj_input_stream.ReInit(stream, 1, 1);
			token_source.ReInit(jj_input_stream);
			token = new Token();
			jj_ntk_kind = - 1;
			jj_gen = 0;
			for (int i = 0; i < 7; i++)
				jj_la1[i] = - 1;
			for (int i = 0; i < jj_2_rtns.Length; i++)
				jj_2_rtns[i] = new JavadocParser.JJCalls();
		}
		
		/// <summary>
		/// Uses the given token manager directly and creates no character stream.
		/// </summary>
		public JavadocParser(JavadocParserTokenManager tm)
		{
			lookingAhead = false;
			{
				jj_kind = - 1;
				jj_lasttokens = new int[100];
				token_source = tm;
				token = new Token();
				jj_ntk_kind = - 1;
				jj_gen = 0;
				for (int i = 0; i < 7; i++)
					jj_la1[i] = - 1;
				for (int i = 0; i < jj_2_rtns.Length; i++)
					jj_2_rtns[i] = new JavadocParser.JJCalls();
			}
		}
		
		public virtual void  ReInit(JavadocParserTokenManager tm)
		{
			token_source = tm;
			token = new Token();
			jj_ntk_kind = - 1;
			jj_gen = 0;
			for (int i = 0; i < 7; i++)
				jj_la1[i] = - 1;
			for (int i = 0; i < jj_2_rtns.Length; i++)
				jj_2_rtns[i] = new JavadocParser.JJCalls();
		}
		
		/// <summary>
		/// Moves to the next token, taking it from the chain or fetching it. On a kind match it
		/// bumps jj_gen. Every 101st successful consume, it clears the start token of JJCalls
		/// entries older than jj_gen, so those tokens are no longer held. On a mismatch it restores
		/// token, records the wanted kind and throws. The fetched token stays in the chain.
		/// </summary>
		[JavaThrownExceptions( "1;com/quavanex/catjwsinfra/catjwsitools/frontend/javadoc/parser/ParseException;")]
		[JavaFlags(0x12)]
		private Token jj_consume_token(int kind)
		{
			Token oldToken;
			if ((oldToken = token).next != null)
				token = token.next;
			else
				token = token.next = token_source.getNextToken();
			jj_ntk_kind = - 1;
			if (token.kind == kind)
			{
				jj_gen++;
				if (++jj_gc > 100)
				{
					jj_gc = 0;
					for (int i = 0; i < jj_2_rtns.Length; i++)
					{
						JavadocParser.JJCalls c = jj_2_rtns[i];
						while (c != null)
						{
							if (c.gen < jj_gen)
								c.first = null;
							c = c.next;
						}
					}
				}
				return token;
			}
			token = oldToken;
			jj_kind = kind;
			throw generateParseException();
		}
		
		/// <summary>
		/// Returns true on mismatch. The budget jj_la is spent only when the scan steps past the
		/// farthest token reached so far. If the budget hits 0 on a matching token at that
		/// frontier, jj_ls is thrown to accept early. In rescan mode it counts the distance from
		/// token to the scan position and records the expected kind there.
		/// </summary>
		[JavaFlags(0x12)]
		private bool jj_scan_token(int kind)
		{
			if (jj_scanpos == jj_lastpos)
			{
				jj_la--;
				if (jj_scanpos.next == null)
				{
					jj_lastpos = jj_scanpos = jj_scanpos.next = token_source.getNextToken();
				}
				else
				{
					jj_lastpos = jj_scanpos = jj_scanpos.next;
				}
			}
			else
			{
				jj_scanpos = jj_scanpos.next;
			}
			if (jj_rescan)
			{
				int i = 0; Token tok = token;
				while (tok != null && tok != jj_scanpos)
				{
					i++; tok = tok.next;
				}
				if (tok != null)
					jj_add_error_token(kind, i);
			}
			if (jj_scanpos.kind != kind)
				return true;
			if (jj_la == 0 && jj_scanpos == jj_lastpos)
				throw jj_ls;
			return false;
		}
		
		/// <summary>
		/// Advances one token with no kind check. It still bumps jj_gen and clears the cached next
		/// kind.
		/// </summary>
		[JavaFlags(0x11)]
		public Token getNextToken()
		{
			if (token.next != null)
				token = token.next;
			else
				token = token.next = token_source.getNextToken();
			jj_ntk_kind = - 1;
			jj_gen++;
			return token;
		}
		
		/// <summary>
		/// Peeks without consuming. Index 0 is the current token, and while lookingAhead is set the
		/// count starts from the scan position. Missing tokens are fetched into the chain.
		/// </summary>
		[JavaFlags(0x11)]
		public Token getToken(int index)
		{
			Token t = lookingAhead?jj_scanpos:token;
			for (int i = 0; i < index; i++)
			{
				if (t.next != null)
					t = t.next;
				else
					t = t.next = token_source.getNextToken();
			}
			return t;
		}
		
		/// <summary>
		/// Looks at the kind of the token after token, fetching it if needed, and caches it in
		/// jj_ntk_kind.
		/// </summary>
		[JavaFlags(0x12)]
		private int jj_ntk()
		{
			if ((jj_nt = token.next) == null)
				return (jj_ntk_kind = (token.next = token_source.getNextToken()).kind);
			else
				return (jj_ntk_kind = jj_nt.kind);
		}
		
		/// <summary>
		/// Positions of 100 or more are ignored to fit jj_lasttokens. If pos extends the current
		/// sequence (endpos 2, pos 3), the kind is appended and endpos becomes 3. Otherwise the
		/// first endpos kinds are saved as a new entry if no equal entry exists, and then the kind
		/// is placed at pos-1 with endpos = pos. For example, endpos 3 and pos 1 store [a,b,c] and
		/// restart the sequence at index 0.
		/// </summary>
		private void  jj_add_error_token(int kind, int pos)
		{
			if (pos >= 100)
				return ;
			if (pos == jj_endpos + 1)
			{
				jj_lasttokens[jj_endpos++] = kind;
			}
			else if (jj_endpos != 0)
			{
				jj_expentry = new int[jj_endpos];
				for (int i = 0; i < jj_endpos; i++)
				{
					jj_expentry[i] = jj_lasttokens[i];
				}
				bool exists = false;
				global::java.util.Enumeration e = jj_expentries.elements();
				while (e.hasMoreElements())
				{
					int[] oldentry = (int[]) e.nextElement();
					if (oldentry.Length == jj_expentry.Length)
					{
						exists = true;
						for (int i = 0; i < jj_expentry.Length; i++)
						{
							if (oldentry[i] != jj_expentry[i])
							{
								exists = false;
								break;
							}
						}
						if (exists)
							break;
					}
				}
				if (!exists)
					jj_expentries.addElement(jj_expentry);
				if (pos != 0)
					jj_lasttokens[(jj_endpos = pos) - 1] = kind;
			}
		}
		
		[JavaFlags(0x11)]
		public void  enable_tracing()
		{
		}
		
		[JavaFlags(0x11)]
		public void  disable_tracing()
		{
		}
		
		/// <summary>
		/// Replays every recorded lookahead whose gen is still ahead of jj_gen, with jj_rescan set
		/// so jj_scan_token records the expected kinds along the way.
		/// </summary>
		[JavaFlags(0x12)]
		private void  jj_rescan_token()
		{
			jj_rescan = true;
			for (int i = 0; i < 3; i++)
			{
				JavadocParser.JJCalls p = jj_2_rtns[i];
				do
				{
					if (p.gen > jj_gen)
					{
						jj_la = p.arg; jj_lastpos = jj_scanpos = p.first;
						switch (i)
						{
							
							case 0:  jj_3_1(); break;
							
							case 1:  jj_3_2(); break;
							
							case 2:  jj_3_3(); break;
						}
					}
					p = p.next;
				}
				while (p != null);
			}
			jj_rescan = false;
		}
		
		/// <summary>
		/// Reuses the first node in the slot whose gen is not beyond jj_gen, or appends a new one.
		/// Because xla - jj_la is the number of budget steps spent, gen ends up as jj_gen plus the
		/// count of newly scanned tokens. For example, with jj_gen 10 and 3 new tokens, gen is 13.
		/// </summary>
		[JavaFlags(0x12)]
		private void  jj_save(int index, int xla)
		{
			JavadocParser.JJCalls p = jj_2_rtns[index];
			while (p.gen > jj_gen)
			{
				if (p.next == null)
				{
					p = (p.next = new JavadocParser.JJCalls());
					break;
				}
				p = p.next;
			}
			p.gen = jj_gen + xla - jj_la; p.first = token; p.arg = xla;
		}
		
		[JavaFlags(0x408005)]
		[JavaThrownExceptions( "1;java/lang/CloneNotSupportedException;")]
		public virtual System.Object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
		
		[JavaFlags(0x408001)]
		public override System.String ToString()
		{
			return ObjectImpl.jloToString(this);
		}
		
		/// <summary>
		/// Derives from java.lang.Error and is used only to unwind a successful scan. jj_2_1,
		/// jj_2_2 and jj_2_3 catch it.
		/// </summary>
		[JavaFlags(0x3a)]
		private sealed class LookaheadSuccess:global::java.lang.Error
		{
			[JavaFlags(2)]
			public LookaheadSuccess()
			{
			}
			
			[JavaFlags(0x408005)]
			[JavaThrownExceptions( "1;java/lang/CloneNotSupportedException;")]
			public override System.Object MemberwiseClone()
			{
				ObjectImpl.clone(this);
				return base.MemberwiseClone();
			}
		}
		
		/// <summary>
		/// A record of one lookahead attempt: the token it started at, its budget, the generation
		/// it reached, and the next record in the same slot.
		/// </summary>
		[JavaFlags(0x38)]
		public sealed class JJCalls
		{
			[JavaFlags(0)]
			public int gen;
			[JavaFlags(0)]
			public Token first;
			[JavaFlags(0)]
			public int arg;
			[JavaFlags(0)]
			public JavadocParser.JJCalls next;
			[JavaFlags(0)]
			public JJCalls()
			{
			}
			
			[JavaFlags(0x408005)]
			[JavaThrownExceptions( "1;java/lang/CloneNotSupportedException;")]
			public System.Object MemberwiseClone()
			{
				ObjectImpl.clone(this);
				return base.MemberwiseClone();
			}
			
			[JavaFlags(0x408001)]
			public override System.String ToString()
			{
				return ObjectImpl.jloToString(this);
			}
		}
	}
}
