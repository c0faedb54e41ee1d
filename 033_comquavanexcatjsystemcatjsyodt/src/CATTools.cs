/*
 * Static helpers for closing streams and sockets while swallowing IOException, reading bytes from
 * a stream as text, and printing console messages inside a "# "-prefixed ASCII frame. printFramed
 * sizes the frame from the longest line, then uses printFramedLine, printRepeat and the private
 * printLine(int) to draw the borders and padding.
 */
namespace com.quavanex.catjsystem.catjsyodt
{
	using com.ms.vjsharp.lang;
	using com.ms.vjsharp.cor;

	public class CATTools
	{
		/// <summary>
		/// Null is ignored, and an IOException from close is printed, never rethrown; the other two
		/// overloads behave the same way.
		/// </summary>
		public static void  closeSafe(java.io.InputStream iObj)
		{
			if (iObj == null)
				return ;
			try
			{
				iObj.close();
			}
			catch (java.io.IOException ioe)
			{
				ioe.printStackTrace();
			}
		}
		
		public static void  closeSafe(java.io.OutputStream iObj)
		{
			if (iObj == null)
				return ;
			try
			{
				iObj.close();
			}
			catch (java.io.IOException ioe)
			{
				ioe.printStackTrace();
			}
		}
		
		public static void  closeSafe(java.net.Socket iObj)
		{
			if (iObj == null)
				return ;
			try
			{
				iObj.close();
			}
			catch (java.io.IOException ioe)
			{
				ioe.printStackTrace();
			}
		}
		
		[JavaThrownExceptions("1;java/io/IOException;")]
		public static System.String readLine(java.io.InputStream iInput)
		{
			int c;
			// Null means the stream ended before any byte was read; an empty line returns an empty
			// string.
			if ((c = iInput.read()) == - 1)
				return null;
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			// Each byte becomes one char, with no multi-byte decoding. The newline is consumed but
			// not returned, and a carriage return is kept; for example, the bytes ab\n give ab.
			for (; c != - 1 && c != '\n'; c = iInput.read())
				sb.Append((char) c);
			return sb.ToString();
		}
		
		[JavaThrownExceptions("1;java/io/IOException;")]
		public static System.String readAll(java.io.InputStream iInput)
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			int c;
			while ((c = iInput.read()) != - 1)
				sb.Append((char) c);
			return sb.ToString();
		}
		
		public static void  printLine(System.String iMessage)
		{
			java.lang.System.@out.println(iMessage);
		}
		
		private const System.String prefix = "# ";
		private const int intMargin = 1;
		private const char vertChar = '|';
		private const char lineChar = '-';
		private const char crossChar = '+';
		public static void  printFramed(System.String iMessage, bool withTop, bool withRight)
		{
			System.String text = iMessage == null ? "null" : iMessage;
			/* compute length */
			java.util.StringTokenizer st = new java.util.StringTokenizer(text, "\n");
			// Width is measured on lines split by \n only, while printing splits on both \n and
			// \r, so a \r still counts toward the width. Empty lines are skipped by the tokenizer.
			int len = 0;
			while (st.hasMoreTokens())
			{
				int tokLen = st.nextToken().Length;
				if (tokLen > len)
					len = tokLen;
			}
			
			if (withTop)
				printLine(len);
			
			/* print message */
			st = new java.util.StringTokenizer(text, "\n\r");
			while (st.hasMoreTokens())
				printFramedLine(st.nextToken(), len, withRight);
			
			// The bottom border is drawn even when withTop is false.
			printLine(len);
		}
		
		private static void  printFramedLine(System.String iLine, int len, bool withRight)
		{
			java.lang.System.@out.print(prefix);
			java.lang.System.@out.print(vertChar);
			printRepeat(' ', intMargin);
			if (withRight)
			{
				java.lang.System.@out.print(iLine);
				// Each line is padded to len plus the margin so the right borders line up. For
				// ab\ncde, len is 3 and ab gets 3 - 2 + 1 = 2 spaces, giving "# | ab  |" and "# |
				// cde |".
				printRepeat(' ', len - iLine.Length + intMargin);
				java.lang.System.@out.println(vertChar);
			}
			else
				java.lang.System.@out.println(iLine);
		}
		
		private static void  printRepeat(char c, int nb)
		{
			for (int i = 0; i < nb; i++)
				java.lang.System.@out.print(c);
		}
		
		private static void  printLine(int len)
		{
			java.lang.System.@out.print(prefix);
			java.lang.System.@out.print(crossChar);
			// The dashes span the text width plus both margins, matching the framed lines; len 3
			// gives five dashes.
			printRepeat(lineChar, len + 2 * intMargin);
			java.lang.System.@out.println(crossChar);
		}
		
		public static System.String getStack(java.lang.Throwable iThrow)
		{
			java.io.StringWriter sw = new java.io.StringWriter();
			iThrow.printStackTrace(new java.io.PrintWriter(sw));
			return sw.ToString();
		}

	}
}
