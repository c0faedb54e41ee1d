// Part of the maker's framework (com.quavanex.catjsystem), written from its callers in 016/021/024.
namespace com.quavanex.catjsystem
{
	/// <summary>The parts of a URL: protocol, host, port (-1 when none is written) and path.</summary>
	public class CATParsedURL
	{
		private readonly System.Uri _uri;

		public CATParsedURL(string url)
		{
			_uri = new System.Uri(url);
		}

		public virtual string getProtocol() => _uri.Scheme;
		public virtual string getHost() => _uri.Host;
		public virtual int getPort() => _uri.IsDefaultPort && _uri.OriginalString.IndexOf(":" + _uri.Port) < 0 ? -1 : _uri.Port;
		public virtual string getPath() => _uri.AbsolutePath;
	}
}
