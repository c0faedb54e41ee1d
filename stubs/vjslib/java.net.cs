// Stands in for the J# runtime (vjslib): java.net sockets, addresses and URLs over System.Net.
using System;
using System.Net;
using System.Net.Sockets;
using java.io;

namespace java.net
{
	/// <summary>
	/// Maps java.net onto System.Net. InetAddress resolves names through Dns and prefers an IPv4
	/// address. Socket and ServerSocket wrap TcpClient and TcpListener and turn their errors into
	/// java.net exceptions. URL parses through Uri and opens a URLConnection that sends its
	/// WebRequest only when its input is asked for.
	/// </summary>
	[Serializable] public class SocketException : IOException
	{
		public SocketException(string message) : base(message) { }
		public SocketException(string message, System.Exception cause) : base(message, cause) { }
	}
	[Serializable] public class BindException : SocketException
	{
		public BindException(string message, System.Exception cause) : base(message, cause) { }
	}
	[Serializable] public class UnknownHostException : IOException
	{
		public UnknownHostException(string message) : base(message) { }
	}
	[Serializable] public class MalformedURLException : IOException
	{
		public MalformedURLException(string message) : base(message) { }
	}

	public sealed class InetAddress
	{
		private readonly string host;
		private readonly IPAddress address;
		private InetAddress(string host, IPAddress address) { this.host = host; this.address = address; }
		public static InetAddress getLocalHost() => getByName(Dns.GetHostName());
		public static InetAddress getByName(string host)
		{
			if (string.IsNullOrEmpty(host)) host = "localhost";
			IPAddress ip;
			if (IPAddress.TryParse(host, out ip)) return new InetAddress(null, ip);
			try
			{
				IPAddress[] all = Dns.GetHostAddresses(host);
				return new InetAddress(host, Array.Find(all, a => a.AddressFamily == AddressFamily.InterNetwork) ?? all[0]);
			}
			catch (System.Exception e) when (e is System.Net.Sockets.SocketException || e is ArgumentException || e is IndexOutOfRangeException) { throw new UnknownHostException(host); }
		}
		public string getHostName()
		{
			if (host != null) return host;
			try { return Dns.GetHostEntry(address).HostName; } catch (System.Exception) { return address.ToString(); }
		}
		public string getHostAddress() => address.ToString();
		internal IPAddress ip => address;
		public override bool Equals(object o) => o is InetAddress a && a.address.Equals(address);
		public override int GetHashCode() => address.GetHashCode();
		public override string ToString() => (host ?? "") + "/" + address;
	}

	public class Socket
	{
		private readonly TcpClient client;
		internal Socket(TcpClient c) { client = c; }
		public Socket(string host, int port)
		{
			client = new TcpClient();
			try { client.Connect(InetAddress.getByName(host).ip, port); }
			catch (System.Net.Sockets.SocketException e) { client.Close(); throw new java.net.SocketException(e.Message, e); }
		}
		public InputStream getInputStream() => new StreamInputStream(client.GetStream());
		public OutputStream getOutputStream() => new StreamOutputStream(client.GetStream());
		public void close() => client.Close();
	}

	public class ServerSocket
	{
		private readonly TcpListener listener;
		public ServerSocket(int port) : this(port, 50) { }
		public ServerSocket(int port, int backlog)
		{
			listener = new TcpListener(IPAddress.Any, port);
			try { listener.Start(backlog); }
			catch (System.Net.Sockets.SocketException e) when (e.SocketErrorCode == SocketError.AddressAlreadyInUse || e.SocketErrorCode == SocketError.AccessDenied) { throw new BindException("Address already in use: " + port, e); }
		}
		public Socket accept()
		{
			try
			{
				return new Socket(listener.AcceptTcpClient());
			}
			catch (System.Net.Sockets.SocketException e) { throw new java.net.SocketException(e.Message, e); }
			catch (ObjectDisposedException e) { throw new java.net.SocketException("Socket closed", e); }
			catch (InvalidOperationException e) { throw new java.net.SocketException("Socket closed", e); }
		}
		public int getLocalPort() => ((IPEndPoint)listener.LocalEndpoint).Port;
		public void close() => listener.Stop();
	}

	public sealed class URL
	{
		private readonly Uri uri;
		private readonly string spec;
		public URL(string spec)
		{
			if (spec == null || !Uri.TryCreate(spec, UriKind.Absolute, out uri) || spec.IndexOf(':') < 1) throw new MalformedURLException(spec == null ? "null" : "no protocol: " + spec);
			this.spec = spec;
		}
		public URL(string protocol, string host, int port, string file) : this(protocol + "://" + host + (port == -1 ? "" : ":" + port) + file) { }
		public string getProtocol() => uri.Scheme;
		public string getHost() => uri.Host;
		public int getPort() => uri.IsDefaultPort && spec.IndexOf(":" + uri.Port, uri.Scheme.Length + 3, StringComparison.Ordinal) < 0 ? -1 : uri.Port;
		public string getFile() => uri.IsFile ? uri.LocalPath : uri.PathAndQuery;
		public string toExternalForm() => spec;
		public URLConnection openConnection() => uri.Scheme == "http" || uri.Scheme == "https" ? new HttpURLConnection(this, uri) : new URLConnection(this, uri);
		public override bool Equals(object o) => o is URL u && u.uri.Equals(uri);
		public override int GetHashCode() => uri.GetHashCode();
		public override string ToString() => spec;
	}

	/// <summary>A connection over WebRequest, made when the input is asked for.</summary>
	public class URLConnection
	{
		private readonly URL url;
		private readonly WebRequest request;
		internal URLConnection(URL url, Uri uri) { this.url = url; request = WebRequest.Create(uri); }
		public virtual InputStream getInputStream()
		{
			WebResponse r;
			try { r = request.GetResponse(); }
			catch (WebException e) when (e.Response is HttpWebResponse h)
			{
				if ((int)h.StatusCode == 404 || (int)h.StatusCode == 410) throw new FileNotFoundException(url.ToString());
				throw new IOException("Server returned HTTP response code: " + (int)h.StatusCode + " for URL: " + url);
			}
			catch (WebException e) { throw new IOException(e.Message, e); }
			return new StreamInputStream(r.GetResponseStream());
		}
	}

	public class HttpURLConnection : URLConnection
	{
		/// <summary>
		/// Adds none of Java's HttpURLConnection methods, such as getResponseCode.
		/// </summary>
		internal HttpURLConnection(URL url, Uri uri) : base(url, uri) { }
	}
}
