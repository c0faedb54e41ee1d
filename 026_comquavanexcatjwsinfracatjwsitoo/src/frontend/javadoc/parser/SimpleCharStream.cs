namespace com.quavanex.catjwsinfra.catjwsitools.frontend.javadoc.parser
{
	/// <summary>
	/// The character stream of the comment token manager: reads characters, keeps those of the
	/// current token so they can be backed up and returned as its image, and tracks line and
	/// column of each character (tabs advance to the next multiple of 8).
	/// </summary>
	public class SimpleCharStream
	{
		private global::java.io.Reader inputStream;
		private System.Text.StringBuilder buffer = new System.Text.StringBuilder();
		private System.Collections.Generic.List<int> lines = new System.Collections.Generic.List<int>();
		private System.Collections.Generic.List<int> columns = new System.Collections.Generic.List<int>();
		private int bufpos = -1;        // index in buffer of the current character
		private int tokenBegin = 0;
		private int line, column;
		private bool prevCharIsCR, prevCharIsLF;

		public SimpleCharStream(global::java.io.Reader dstream, int startline, int startcolumn)
		{
			ReInit(dstream, startline, startcolumn);
		}

		public SimpleCharStream(global::java.io.InputStream dstream, int startline, int startcolumn)
			: this(new global::java.io.InputStreamReader(dstream), startline, startcolumn)
		{
		}

		public virtual void ReInit(global::java.io.Reader dstream, int startline, int startcolumn)
		{
			inputStream = dstream;
			line = startline;
			column = startcolumn - 1;
			buffer.Length = 0; lines.Clear(); columns.Clear();
			bufpos = -1; tokenBegin = 0;
			prevCharIsCR = prevCharIsLF = false;
		}

		public virtual void ReInit(global::java.io.InputStream dstream, int startline, int startcolumn)
		{
			ReInit(new global::java.io.InputStreamReader(dstream), startline, startcolumn);
		}

		/// <summary>Starts a new token with the next character and returns it.</summary>
		public virtual char BeginToken()
		{
			// Characters before the new token are no longer needed.
			if (bufpos + 1 > 0)
			{
				int drop = bufpos + 1;
				buffer.Remove(0, drop); lines.RemoveRange(0, drop); columns.RemoveRange(0, drop);
				bufpos = -1;
			}
			char c = readChar();
			tokenBegin = bufpos;
			return c;
		}

		public virtual char readChar()
		{
			if (bufpos + 1 < buffer.Length)
				return buffer[++bufpos];
			int c = inputStream.read();
			if (c == -1)
				throw new global::java.io.IOException("End of stream");
			char ch = (char)c;
			if (prevCharIsLF) { prevCharIsLF = false; line++; column = 0; }
			else if (prevCharIsCR)
			{
				prevCharIsCR = false;
				if (ch == '\n') prevCharIsLF = true;
				else { line++; column = 0; }
			}
			if (ch == '\r') prevCharIsCR = true;
			else if (ch == '\n') prevCharIsLF = true;
			if (ch == '\t') column = (column / 8 + 1) * 8; else column++;
			buffer.Append(ch); lines.Add(line); columns.Add(column);
			return buffer[++bufpos];
		}

		/// <summary>Puts back the last <paramref name="amount"/> characters read.</summary>
		public virtual void backup(int amount)
		{
			bufpos -= amount;
		}

		public virtual System.String GetImage()
		{
			return bufpos < tokenBegin ? "" : buffer.ToString(tokenBegin, bufpos - tokenBegin + 1);
		}

		public virtual char[] GetSuffix(int len)
		{
			return buffer.ToString(bufpos - len + 1, len).ToCharArray();
		}

		// At the end of the input no character is left in the buffer: the position is then the
		// one after the last character read.
		public virtual int getBeginLine() => tokenBegin >= 0 && tokenBegin < lines.Count ? lines[tokenBegin] : line;
		public virtual int getBeginColumn() => tokenBegin >= 0 && tokenBegin < columns.Count ? columns[tokenBegin] : column;
		public virtual int getEndLine() => bufpos >= 0 && bufpos < lines.Count ? lines[bufpos] : line;
		public virtual int getEndColumn() => bufpos >= 0 && bufpos < columns.Count ? columns[bufpos] : column;
		public virtual int getLine() => getEndLine();
		public virtual int getColumn() => getEndColumn();

		public virtual void Done()
		{
			buffer = null;
		}
	}
}
