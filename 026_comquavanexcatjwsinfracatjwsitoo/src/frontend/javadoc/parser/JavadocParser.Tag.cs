using com.ms.vjsharp.cor;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser
{
	using Token = com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser.JavaToken;
	using IModelElement_Fields = com.quavanex.catjwsinfra.catjwsitools.model.IModelElement_Fields;

	/// <summary>
	/// The tag production and the error report of the comment parser. Tags read:
	/// "@param name text", "@return text" (kept under the name "return"), "@throws Name text",
	/// "@replica name Schema[:Element]" (the data-set type urn:com:quavanex:plmdataset:Schema),
	/// "@CAA2Level L0|L1" (anything else is internal), "@GUID 8-4-4-4-12 hex" and any other
	/// "@tag text", kept whole as an other comment.
	/// </summary>
	public partial class JavadocParser
	{
		static JavadocParser()
		{
			jj_la1_0();
		}

		private int ntk()
		{
			return (jj_ntk_kind == -1) ? jj_ntk() : jj_ntk_kind;
		}

		private string word()
		{
			return jj_consume_token(15).image;
		}

		[JavaThrownExceptions("1;com/quavanex/catjwsinfra/catjwsitools/frontend/javadoc/parser/ParseException;")]
		public void tag(CommentResult result)
		{
			jj_consume_token(4);
			for (; ; )
			{
				if (ntk() != 5)
				{
					jj_la1[4] = jj_gen;
					break;
				}
				jj_consume_token(5);
			}
			global::java.lang.StringBuffer text = new global::java.lang.StringBuffer();
			switch (ntk())
			{
				case 8:
				{
					jj_consume_token(8);
					string name = word();
					line(text);
					result.addParameterDescription(name, text.ToString());
					break;
				}
				case 9:
				{
					jj_consume_token(9);
					string name = word();
					string type = word();
					int colon = type.IndexOf(':');
					string schema = colon < 0 ? type : type.Substring(0, colon);
					string element = colon < 0 ? type : type.Substring(colon + 1);
					result.addReplica(name, new javax.xml.@namespace.QName("urn:com:quavanex:plmdataset:" + schema, element));
					line(text);
					break;
				}
				case 10:
					jj_consume_token(10);
					line(text);
					result.addParameterDescription("return", text.ToString());
					break;
				case 11:
				{
					jj_consume_token(11);
					string name = word();
					line(text);
					result.addExceptionDescription(name, text.ToString());
					break;
				}
				case 12:
					jj_consume_token(12);
					line(text);
					string level = text.ToString();
					result.setCaaLevel(level.IndexOf("L0") >= 0 ? IModelElement_Fields.CAA_L0 : level.IndexOf("L1") >= 0 ? IModelElement_Fields.CAA_L1 : IModelElement_Fields.CAA_INTERNAL);
					break;
				case 13:
				{
					jj_consume_token(13);
					string g = jj_consume_token(18).image.Trim('{', '}').Replace("-", "");
					int[] rest = new int[8];
					for (int i = 0; i < 8; i++)
						rest[i] = System.Convert.ToInt32(g.Substring(16 + 2 * i, 2), 16);
					result.setIid(new com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl.GUID(
						System.Convert.ToInt64(g.Substring(0, 8), 16), System.Convert.ToInt32(g.Substring(8, 4), 16), System.Convert.ToInt32(g.Substring(12, 4), 16), rest));
					break;
				}
				case 14:
				{
					Token t = jj_consume_token(14);
					line(text);
					result.addOtherComment(t.image + (text.length() > 0 ? " " + text : ""));
					break;
				}
				default:
					jj_la1[5] = jj_gen;
					jj_consume_token(-1);
					throw new ParseException();
			}
		}

		/// <summary>Builds the error for the token that did not fit: what was found and which kinds could have come.</summary>
		public ParseException generateParseException()
		{
			jj_expentries = new global::java.util.Vector();
			bool[] la1tokens = new bool[19];
			if (jj_kind >= 0)
			{
				la1tokens[jj_kind] = true;
				jj_kind = -1;
			}
			for (int i = 0; i < 7; i++)
				if (jj_la1[i] == jj_gen)
					for (int j = 0; j < 32; j++)
						if ((jj_la1_0_values[i] & (1 << j)) != 0)
							la1tokens[j] = true;
			for (int i = 0; i < 19; i++)
				if (la1tokens[i])
				{
					jj_expentry = new int[] { i };
					jj_expentries.addElement(jj_expentry);
				}
			jj_endpos = 0;
			jj_rescan_token();
			jj_add_error_token(0, 0);
			int[][] exptokseq = new int[jj_expentries.size()][];
			for (int i = 0; i < jj_expentries.size(); i++)
				exptokseq[i] = (int[])jj_expentries.elementAt(i);
			return new ParseException(token, exptokseq, JavadocParserConstants_Fields.tokenImage);
		}
	}
}
