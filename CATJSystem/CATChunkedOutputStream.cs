// Part of the maker's framework (com.quavanex.catjsystem), used by 016/021/024.
namespace com.quavanex.catjsystem
{
	/// <summary>
	/// Writes HTTP/1.1 chunked framing: each write is sent as "hex-size CRLF data CRLF";
	/// endOfStream sends the last chunk "0 CRLF CRLF" and flushes.
	/// </summary>
	public class CATChunkedOutputStream : java.io.OutputStream
	{
		private readonly java.io.OutputStream _out;

		public CATChunkedOutputStream(java.io.OutputStream @out)
		{
			_out = @out;
		}

		public override void write(int b)
		{
			write(new sbyte[] { (sbyte)b }, 0, 1);
		}

		public override void write(sbyte[] b, int off, int len)
		{
			if (len <= 0) return;
			writeAscii(System.Convert.ToString(len, 16) + "\r\n");
			_out.write(b, off, len);
			writeAscii("\r\n");
		}

		public virtual void endOfStream()
		{
			writeAscii("0\r\n\r\n");
			_out.flush();
		}

		public override void flush() => _out.flush();

		private void writeAscii(string s)
		{
			sbyte[] bytes = new sbyte[s.Length];
			for (int i = 0; i < s.Length; i++) bytes[i] = (sbyte)s[i];
			_out.write(bytes, 0, bytes.Length);
		}
	}
}
