// Part of the maker's framework (com.quavanex.catjsystem), used by 016/021/024.
namespace com.quavanex.catjsystem
{
	/// <summary>Reads the body of HTTP/1.1 chunked framing; -1 after the last (zero-size) chunk.</summary>
	public class CATChunkedInputStream : java.io.InputStream
	{
		private readonly java.io.InputStream _in;
		private int _left = 0;
		private bool _eof = false;

		public CATChunkedInputStream(java.io.InputStream @in)
		{
			_in = @in;
		}

		public override int read()
		{
			sbyte[] b = new sbyte[1];
			return read(b, 0, 1) < 1 ? -1 : (b[0] & 0xff);
		}

		public override int read(sbyte[] b, int off, int len)
		{
			if (_eof) return -1;
			if (_left == 0)
			{
				string line = readLine();
				if (line != null && line.Length == 0) line = readLine();   // CRLF closing the previous chunk
				int semi = line == null ? -1 : line.IndexOf(';');
				if (semi >= 0) line = line.Substring(0, semi);
				_left = line == null ? 0 : System.Convert.ToInt32(line.Trim(), 16);
				if (_left == 0)
				{
					// Trailer lines up to the empty line end the stream.
					while (line != null && (line = readLine()) != null && line.Length > 0) { }
					_eof = true;
					return -1;
				}
			}
			int n = _in.read(b, off, System.Math.Min(len, _left));
			if (n < 0) { _eof = true; return -1; }
			_left -= n;
			return n;
		}


		private string readLine()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			int c;
			while ((c = _in.read()) != -1 && c != '\n')
				if (c != '\r') sb.Append((char)c);
			return c == -1 && sb.Length == 0 ? null : sb.ToString();
		}
	}
}
