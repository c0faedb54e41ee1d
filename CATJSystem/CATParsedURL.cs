// Part of the maker's framework (com.quavanex.catjsystem), used by 016/021/024.
namespace com.quavanex.catjsystem
{
	/// <summary>The parts of a URL: protocol, host, port (-1 when none is written) and path. A string that is
	/// no URL of the form protocol://host... has no protocol (null), the whole string as its host, no port and an empty path.</summary>
	public class CATParsedURL
	{
		private readonly System.Uri _uri;
		private readonly string _text;

		public CATParsedURL(string url)
		{
			if (url == null || url.IndexOf("://") < 0 || !System.Uri.TryCreate(url, System.UriKind.Absolute, out _uri))
				_text = url;
		}

		public virtual string getProtocol() => _uri?.Scheme;
		public virtual string getHost() => _uri == null ? _text : _uri.Host;
		public virtual int getPort() => _uri == null ? -1 : _uri.IsDefaultPort && _uri.OriginalString.IndexOf(":" + _uri.Port) < 0 ? -1 : _uri.Port;
		public virtual string getPath() => _uri == null ? "" : _uri.AbsolutePath;
	}
}
