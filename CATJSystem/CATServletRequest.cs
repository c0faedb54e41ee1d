// Part of the maker's framework (com.quavanex.catjsystem), used by 008 016 017.
namespace com.quavanex.catjsystem
{
	/// <summary>
	/// One HTTP exchange as a servlet sees it: method, URI and query parameters of the request,
	/// its body, and the response's type, length, error status and body.
	/// </summary>
	public class CATServletRequest
	{
		private readonly string _method;
		private readonly string _requestURI;
		/// <summary>
		/// Maps each decoded parameter name to its decoded value; a name written without "=" maps
		/// to "".
		/// </summary>
		private readonly java.util.Hashtable _parameters = new java.util.Hashtable();
		private readonly java.io.InputStream _input;
		private readonly java.io.OutputStream _output;
		private string _contentType;
		private int _contentLength = -1;
		private int _status = 200;
		private string _statusMessage;

		/// <param name="requestURI">path, with the query string (a=1&amp;b=2, URL-encoded) if any</param>
		public CATServletRequest(string method, string requestURI, string contentType, int contentLength, java.io.InputStream input, java.io.OutputStream output)
		{
			_method = method;
			// Splits at the first "?" only, so any later "?" stays in the query; "/a/b?x=1&y"
			// gives URI "/a/b", x "1" and y "".
			int q = requestURI.IndexOf('?');
			_requestURI = q < 0 ? requestURI : requestURI.Substring(0, q);
			if (q >= 0)
				foreach (string pair in requestURI.Substring(q + 1).Split('&'))
				{
					// Empty pairs, as from "&&" or a trailing "&", are skipped.
					if (pair.Length == 0) continue;
					int eq = pair.IndexOf('=');
					// "+" becomes a space before unescaping, so an encoded plus survives:
					// "a+b%2Bc" decodes to "a b+c".
					string name = System.Uri.UnescapeDataString((eq < 0 ? pair : pair.Substring(0, eq)).Replace('+', ' '));
					// When a name repeats, the first value is kept and later ones are dropped.
					if (_parameters.get(name) == null)
						_parameters.put(name, eq < 0 ? "" : System.Uri.UnescapeDataString(pair.Substring(eq + 1).Replace('+', ' ')));
				}
			_contentType = contentType;
			_contentLength = contentLength;
			_input = input;
			_output = output;
		}

		public virtual string getMethod() { return _method; }
		public virtual string getRequestURI() { return _requestURI; }
		public virtual string getParameter(string name) { return (string)_parameters.get(name); }
		/// <summary>
		/// Names come in the hashtable's order, not the order of the query.
		/// </summary>
		public virtual java.util.Enumeration getParameterNames() { return _parameters.keys(); }
		public virtual java.io.InputStream getInput() { return _input; }
		public virtual java.io.OutputStream getOutput() { return _output; }
		public virtual string getContentType() { return _contentType; }
		public virtual void setContentType(string type) { _contentType = type; }
		public virtual int getContentLength() { return _contentLength; }
		public virtual void setContentLength(int length) { _contentLength = length; }
		/// <summary>
		/// Stays 200 unless sendError changes it.
		/// </summary>
		public virtual int getStatus() { return _status; }
		public virtual string getStatusMessage() { return _statusMessage; }

		/// <summary>
		/// Only records the status and message; nothing is written to the output here.
		/// </summary>
		public virtual void sendError(int code, string message)
		{
			_status = code;
			_statusMessage = message;
		}
	}
}
