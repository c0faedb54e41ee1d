// Part of the maker's framework (com.quavanex.catjsystem.catjsyhttp), used by 016/038.
using System.Net;

namespace com.quavanex.catjsystem.catjsyhttp
{
	/// <summary>
	/// One HTTP POST exchange. The body comes from an <see cref="ISerializable"/>, the answer goes to an
	/// <see cref="IDeserializable"/>. A 2xx answer, and a 500 answer with a body (a SOAP fault), are
	/// read; any other status is a <see cref="TransportException"/> and <see cref="getResponseStatus"/>
	/// tells which. A 401/407 challenge is answered once with the header lines of the registered
	/// login exits (<see cref="CATLogin"/>), if one gives any.
	/// </summary>
	public class HttpConnection
	{
		private int _status = -1;

		public HttpConnection()
		{
		}

		public virtual int getResponseStatus() => _status;

		public virtual void transport(string url, java.util.Hashtable headers, ISerializable request, IDeserializable response)
		{
			string[] authLines = null;
			for (int attempt = 0; ; attempt++)
			{
				HttpWebResponse answer = null;
				try
				{
					HttpWebRequest req = (HttpWebRequest)WebRequest.Create(url);
					req.Method = "POST";
					req.AllowAutoRedirect = true;
					java.util.Enumeration keys = headers == null ? null : headers.keys();
					while (keys != null && keys.hasMoreElements())
					{
						string name = (string)keys.nextElement();
						string value = (string)headers.get(name);
						if (string.Equals(name, "Content-Type", System.StringComparison.OrdinalIgnoreCase)) req.ContentType = value;
						else req.Headers[name] = value;
					}
					for (int i = 0; authLines != null && i < authLines.Length; i++)
					{
						int colon = authLines[i].IndexOf(':');
						if (colon > 0) req.Headers[authLines[i].Substring(0, colon).Trim()] = authLines[i].Substring(colon + 1).Trim();
					}
					java.io.ByteArrayOutputStream body = new java.io.ByteArrayOutputStream();
					if (request != null) request.serialize(body);
					byte[] bytes = (byte[])(System.Array)body.toByteArray();
					req.ContentLength = bytes.Length;
					using (System.IO.Stream s = req.GetRequestStream()) s.Write(bytes, 0, bytes.Length);
					try
					{
						answer = (HttpWebResponse)req.GetResponse();
					}
					catch (WebException e) when (e.Response is HttpWebResponse)
					{
						answer = (HttpWebResponse)e.Response;
					}
					_status = (int)answer.StatusCode;
					if ((_status == 401 || _status == 407) && attempt == 0)
					{
						string challenge = answer.Headers[_status == 401 ? "WWW-Authenticate" : "Proxy-Authenticate"];
						authLines = CATLogin.login(challenge, _status == 407);
						if (authLines != null) continue;
					}
					bool readable = (_status >= 200 && _status < 300) || (_status == 500 && answer.ContentLength != 0);
					if (!readable)
						throw new TransportException("HTTP status " + _status + " " + answer.StatusDescription + " from " + url);
					if (response != null)
						using (System.IO.Stream s = answer.GetResponseStream())
						{
							java.io.ByteArrayOutputStream all = new java.io.ByteArrayOutputStream();
							byte[] buf = new byte[8192];
							int n;
							while ((n = s.Read(buf, 0, buf.Length)) > 0) all.write((sbyte[])(System.Array)buf, 0, n);
							response.deserialize(new java.io.ByteArrayInputStream(all.toByteArray()));
						}
					return;
				}
				catch (TransportException)
				{
					throw;
				}
				catch (WebException e)
				{
					throw new TransportException(e.Message, com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));
				}
				catch (System.IO.IOException e)
				{
					throw new TransportException(e.Message, com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));
				}
				finally
				{
					if (answer != null) answer.Close();
				}
			}
		}
	}
}
