/*
 * Turns Java source text into a token list and walks it once to fill a ParserResult. ReInit has to
 * run before CompilationUnit: it reads the whole stream, and tokenize builds two parallel lists,
 * the tokens and the Javadoc comment that precedes each token. All the parsing methods share the
 * cursor _pos through peek and next. CompilationUnit reads the package, the imports and each
 * top-level type, then hands the type body to members. members records the method keys, parameter
 * names and comments, using addParam and clrName to build the CLR type names and skipBlock to step
 * over bodies.
 */
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.java.parser
{
	using global::java.io;
	using global::java.util;

	/// <summary>
	/// Reads a Java source file into a <see cref="ParserResult"/>: its imports, the Javadoc comment
	/// of the top-level type (under the qualified type name), of each field (under
	/// "Type.field") and of each method, and the parameter names of each method. Methods are keyed
	/// the way the frontend finds them by reflection: "ReturnType name(ParamType, ParamType)", with
	/// Java primitives as their CLR names (int gives Int32) and other types qualified through the
	/// imports (String gives System.String).
	/// </summary>
	public class JavaParser : IJavaParser
	{
		/// <summary>
		/// _tokens and _docs always have the same length; the entry at an index in _docs is the
		/// comment attached to the token at the same index.
		/// </summary>
		private System.Collections.Generic.List<string> _tokens = new System.Collections.Generic.List<string>();
		private System.Collections.Generic.List<string> _docs = new System.Collections.Generic.List<string>();
		private int _pos;

		public JavaParser()
		{
		}

		public virtual void ReInit(InputStream stream)
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			// The stream is decoded with the default charset one character at a time until read
			// returns -1.
			Reader reader = new InputStreamReader(stream);
			int c;
			while ((c = reader.read()) != -1) sb.Append((char)c);
			reader.close();
			tokenize(sb.ToString());
		}

		/// <summary>Splits the text into tokens; each token also carries the Javadoc comment just before it (or null).</summary>
		private void tokenize(string s)
		{
			// Everything is reset here, so calling ReInit again starts a fresh parse.
			_tokens.Clear(); _docs.Clear(); _pos = 0;
			string doc = null;
			int i = 0;
			while (i < s.Length)
			{
				char c = s[i];
				if (char.IsWhiteSpace(c)) { i++; continue; }
				if (c == '/' && i + 1 < s.Length && s[i + 1] == '/') { while (i < s.Length && s[i] != '\n') i++; continue; }
				if (c == '/' && i + 1 < s.Length && s[i + 1] == '*')
				{
					int end = s.IndexOf("*/", i + 2);
					end = end < 0 ? s.Length : end + 2;
					if (i + 2 < s.Length && s[i + 2] == '*' && end - i > 4) doc = s.Substring(i, end - i);
					i = end;
					continue;
				}
				int start = i;
				if (c == '"' || c == '\'')
				{
					// A backslash skips the character after it, so an escaped quote such as "a\"b"
					// stays one token. An unterminated literal runs to the end of the text.
					for (i++; i < s.Length && s[i] != c; i++) if (s[i] == '\\') i++;
					i++;
				}
				else if (char.IsLetterOrDigit(c) || c == '_' || c == '$')
					while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '$' || s[i] == '.')) i++;
				else
					i++;
				// i can step past the end after an escape or a missing closing quote, and Min
				// keeps the Substring inside the text.
				_tokens.Add(s.Substring(start, System.Math.Min(i, s.Length) - start));
				_docs.Add(doc);
				// The comment is attached only to the first token after it, which is the first
				// token of the declaration.
				doc = null;
			}
		}

		private string peek(int ahead = 0) => _pos + ahead < _tokens.Count ? _tokens[_pos + ahead] : null;
		private string next() => _pos < _tokens.Count ? _tokens[_pos++] : null;

		private static readonly string[] MODIFIERS = { "public", "protected", "private", "static", "abstract", "final", "native", "synchronized", "transient", "volatile", "strictfp" };

		public virtual void CompilationUnit(ParserResult parserResult)
		{
			string package = null;
			while (peek() != null)
			{
				string t = peek();
				if (t == "package") { next(); package = next(); next(); }
				else if (t == "import")
				{
					next();
					string name = next();
					// The word token ends with its dot ("java.util."), and the separate "*" token
					// is appended to make "java.util.*".
					if (peek() == "*") { next(); name += "*"; }
					next();
					parserResult.addImport(name);
				}
				else if (t == ";") next();
				else
				{
					// The doc is read before the modifiers are skipped, because it is attached to
					// the first modifier token.
					string doc = firstDoc();
					while (System.Array.IndexOf(MODIFIERS, peek()) >= 0) next();
					string kind = next();
					if (kind != "class" && kind != "interface")
						throw new com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser.ParseException("Type declaration expected, found " + kind);
					string name = next();
					string qualified = package == null ? name : package + "." + name;
					if (doc != null) parserResult.addComment(qualified, doc);
					while (peek() != null && peek() != "{") next();
					// This consumes the '{' that follows the extends and implements tokens.
					// members then consumes the body up to and including its '}'.
					next();
					members(parserResult, qualified);
				}
			}
		}

		/// <summary>The Javadoc comment before the declaration starting at the current token.</summary>
		private string firstDoc() => _pos < _docs.Count ? _docs[_pos] : null;

		private void members(ParserResult result, string qualified)
		{
			while (peek() != null && peek() != "}")
			{
				string doc = firstDoc();
				System.Collections.Generic.List<string> head = new System.Collections.Generic.List<string>();
				// For example, "public static int[] f(" gives the head [public, static, int, [, ],
				// f].
				while (peek() != null && peek() != "(" && peek() != ";" && peek() != "{" && peek() != "=" && peek() != "}")
					head.Add(next());
				string t = next();
				// A nested type's body is skipped whole, so its members are never recorded.
				if (t == "{") { skipBlock(); continue; }                       // initializer or nested type
				if (t == "(")
				{
					System.Collections.Generic.List<string> names = new System.Collections.Generic.List<string>();
					System.Collections.Generic.List<string> types = new System.Collections.Generic.List<string>();
					System.Collections.Generic.List<string> param = new System.Collections.Generic.List<string>();
					for (string p = next(); p != null && p != ")"; p = next())
					{
						if (p == ",") { addParam(result, param, names, types); param.Clear(); }
						else param.Add(p);
					}
					addParam(result, param, names, types);
					head.RemoveAll(h => System.Array.IndexOf(MODIFIERS, h) >= 0);
					string methodName = head.Count > 0 ? head[head.Count - 1] : "";
					// For example, "public String get(int[] a)" leaves the head [String, get] and
					// gives the key "System.String get(Int32[])". A constructor leaves only its
					// name in the head and gets "Void".
					string key = (head.Count > 1 ? clrName(result, string.Join("", head.GetRange(0, head.Count - 1))) : "Void") + " " + methodName + "(" + string.Join(", ", types) + ")";
					ArrayList list = new ArrayList();
					foreach (string n in names) list.add(n);
					result.addParameterNames(key, list);
					if (doc != null) result.addComment(key, doc);
					while (peek() != null && peek() != ";" && peek() != "{") next();   // throws clause
					// An abstract or interface method ends in ';' and has no body to skip.
					if (next() == "{") skipBlock();
				}
				else
				{
					// A field: its name is the last word before '=' or ';'.
					if (doc != null && head.Count > 0) result.addComment(qualified + "." + head[head.Count - 1], doc);
					// A '{' inside an initializer, such as an anonymous class body, is skipped so
					// that its inner ';' does not end the field early.
					while (t != null && t != ";") { if (t == "{") skipBlock(); t = next(); }
				}
			}
			// This consumes the '}' that closes the type body.
			next();
		}

		private void addParam(ParserResult result, System.Collections.Generic.List<string> param, System.Collections.Generic.List<string> names, System.Collections.Generic.List<string> types)
		{
			param.RemoveAll(p => p == "final");
			// An empty parameter list reaches here with no tokens and adds nothing.
			if (param.Count < 2) return;
			int nameAt = param.LastIndexOf(param.FindLast(p => p != "[" && p != "]"));
			// The last token that is not a bracket is the name. Brackets on either side of it join
			// the type, so "String args[]" and "String[] args" both give "String[]".
			string type = string.Join("", param.GetRange(0, nameAt)) + string.Join("", param.GetRange(nameAt + 1, param.Count - nameAt - 1));
			names.Add(param[nameAt]);
			types.Add(clrName(result, type));
		}

		private void skipBlock()
		{
			// depth starts at 1 because the caller has already consumed the opening '{'. The loop
			// stops after the matching '}' or at the end of the tokens.
			for (int depth = 1; depth > 0 && peek() != null; )
			{
				string t = next();
				if (t == "{") depth++;
				else if (t == "}") depth--;
			}
		}

		/// <summary>The CLR reflection name of a Java source type: int[] gives Int32[], String gives System.String.</summary>
		private static string clrName(ParserResult result, string type)
		{
			string dims = "";
			// Each trailing "[]" is stripped and added back after mapping, so "int[][]" gives
			// "Int32[][]".
			while (type.EndsWith("[]")) { dims += "[]"; type = type.Substring(0, type.Length - 2); }
			string name;
			switch (type)
			{
				case "void": name = "Void"; break;
				case "boolean": name = "Boolean"; break;
				// A Java byte is signed, so it maps to SByte and not Byte.
				case "byte": name = "SByte"; break;
				case "char": name = "Char"; break;
				case "short": name = "Int16"; break;
				case "int": name = "Int32"; break;
				case "long": name = "Int64"; break;
				case "float": name = "Single"; break;
				case "double": name = "Double"; break;
				case "String": case "java.lang.String": name = "System.String"; break;
				case "Object": case "java.lang.Object": name = "System.Object"; break;
				default: name = result.getQualifiedName(type); break;
			}
			return name + dims;
		}
	}
}
