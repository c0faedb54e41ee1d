// Part of the maker's framework (com.quavanex.catjsystem.catjsyhttp), used by 016/038.
namespace com.quavanex.catjsystem.catjsyhttp
{
	/// <summary>
	/// A Writer that lays out the XML written through it: each tag that follows another tag starts
	/// a new line, indented by two spaces per open element. Text content is passed unchanged.
	/// </summary>
	public class HttpSoapXmlFormatter : java.io.Writer
	{
		private readonly java.io.Writer _out;
		private int _depth = 0;
		private char _prev = '\0';        // last character written outside tags ('>' after a tag)
		private bool _inTag = false;
		private bool _closing = false;
		private bool _special = false;     // <? or <!
		private char _last = '\0';

		public HttpSoapXmlFormatter(java.io.Writer @out)
		{
			_out = @out;
		}

		public override void write(char[] cbuf, int off, int len)
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			for (int i = off; i < off + len; i++)
			{
				char c = cbuf[i];
				if (!_inTag && c == '<')
				{
					_inTag = true; _closing = false; _special = false;
					char next = i + 1 < off + len ? cbuf[i + 1] : '\0';
					_closing = next == '/';
					_special = next == '?' || next == '!';
					if (_closing) _depth = System.Math.Max(0, _depth - 1);
					if (_prev == '>')
						sb.Append('\n').Append(' ', 2 * _depth);
				}
				else if (_inTag && c == '>')
				{
					_inTag = false;
					if (!_closing && !_special && _last != '/') _depth++;
					_prev = '>';
					sb.Append(c); _last = c;
					continue;
				}
				else if (!_inTag)
					_prev = c;
				sb.Append(c);
				_last = c;
			}
			_out.write(sb.ToString());
		}

		public override void flush() => _out.flush();
		public override void close() => _out.close();
	}
}
