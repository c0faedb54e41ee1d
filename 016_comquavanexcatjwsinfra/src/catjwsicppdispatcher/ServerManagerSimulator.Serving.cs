/*
 * The simulator's serving loop takes one connection at a time, reads only the request line and
 * skips the headers. It then sends the request to a handler chosen by path prefix, and the handler
 * returns a key=value body. A handler exception becomes an error body rather than a dropped
 * connection. Every reply is a 200 status, so callers tell failures apart only by the body.
 * handleStartServer numbers servers from a counter guarded by the instance lock and starts the
 * program on its own thread.
 */
namespace com.quavanex.catjwsinfra.catjwsicppdispatcher
{
	using global::java.io;
	using global::java.net;
	using global::java.util;

	/// <summary>
	/// The serving half of the simulator: it answers the ServerManager HTTP requests
	/// (GET /Authenticate, /StartServer, /StopServer) on the bound port, each reply an HTML body
	/// "&lt;HTML&gt;key=value?key=value&lt;/HTML&gt;" as ServerManagerClient reads it; failures answer
	/// error=...?errorId=...?errorMsg=... .
	/// </summary>
	public partial class ServerManagerSimulator
	{
		public virtual void run()
		{
			while (true)
			{
				Socket socket;
				try
				{
					socket = _serverSocket.accept();
				}
				catch (global::System.Exception)
				{
					// A failing accept is the only way out of the loop, so serving stops for good
					// here.
					return;
				}
				try
				{
					BufferedReader reader = new BufferedReader(new InputStreamReader(socket.getInputStream()));
					string requestLine = reader.readLine();
					// Headers are read up to the blank line and thrown away; a request body is
					// never read.
					for (string header = reader.readLine(); header != null && header.Length > 0; header = reader.readLine()) { }
					string body;
					try
					{
						body = handle(requestLine);
					}
					catch (global::System.Exception ex)
					{
						string message = (ex is global::java.lang.Throwable) ? ((global::java.lang.Throwable)ex).getMessage() : ex.Message;
						// The same message fills both error and errorMsg.
						body = "error=" + message + "?errorId=SimulatorError?errorMsg=" + message;
					}
					string html = "<HTML>" + body + "</HTML>";
					sbyte[] bytes = com.ms.vjsharp.lang.StringImpl.getBytes("HTTP/1.1 200 OK\r\nContent-Length: " + html.Length + "\r\n\r\n" + html);
					OutputStream output = socket.getOutputStream();
					output.write(bytes, 0, bytes.Length);
					output.flush();
					socket.close();
				}
				catch (global::System.Exception ex)
				{
					// A failure on one connection is only printed, and the loop goes back to
					// accept the next one.
					global::java.lang.System.@out.println(ex.ToString());
				}
			}
		}

		private string handle(string requestLine)
		{
			if (requestLine == null)
				throw new global::java.lang.IllegalArgumentException(BAD_FORMAT);
			// This drops the protocol suffix, e.g. "GET /StopServer?clientId=7 HTTP/1.1" becomes
			// "GET /StopServer?clientId=7"; a line with no suffix is kept whole.
			int end = requestLine.LastIndexOf(" HTTP/");
			string request = end > 0 ? requestLine.Substring(0, end) : requestLine;
			int q = request.IndexOf('?');
			// The whole query is percent-decoded before it is split into pairs; a request with no
			// '?' gives an empty table.
			Hashtable args = _toKeyValuePairs(q < 0 ? "" : global::System.Uri.UnescapeDataString(request.Substring(q + 1)));
			if (request.StartsWith(AUTHENTICATE))
				return handleAuthenticate(args);
			if (request.StartsWith(STARTSERVER))
				return handleStartServer(args);
			if (request.StartsWith(STOPSERVER))
				return handleStopServer(args);
			throw new global::java.lang.IllegalArgumentException(BAD_FORMAT);
		}

		/// <summary>
		/// Starts the program "name" with the values of arg0, arg1, ... as its arguments, registered
		/// under the client id so that /StopServer ends it; answers the new server id.
		/// </summary>
		public virtual string handleStartServer(Hashtable args)
		{
			string clientId = (string)args.get("clientId");
			if (clientId == null)
				throw new global::java.lang.IllegalArgumentException("unspecified clientId");
			string name = (string)args.get("name");
			if (name == null)
				throw new global::java.lang.IllegalArgumentException("unspecified server name");
			global::java.lang.StringBuffer arguments = new global::java.lang.StringBuffer();
			// Arguments are read from arg0 upward and stop at the first missing index, so arg0 and
			// arg2 without arg1 give only arg0. Each value is quoted and they are joined by
			// spaces, e.g. "a" "b c".
			for (int i = 0; args.containsKey("arg" + i); i++)
			{
				if (i > 0)
					arguments.append(' ');
				arguments.append("\"").append((string)args.get("arg" + i)).append("\"");
			}
			string outstr;
			lock (this)
			{
				// The increment and the formatting happen under the lock, so concurrent starts get
				// distinct ids.
				_serverId++;
				outstr = "serverId=" + padWithZeros(global::java.lang.Integer.toString(_serverId), 5);
			}
			global::java.lang.Thread launcher = new global::java.lang.Thread(new Launch(name, arguments.ToString(), clientId, _processes));
			// The id is returned without waiting for the program to start, and the daemon thread
			// does not keep the process alive.
			launcher.setDaemon(true);
			launcher.start();
			global::java.lang.System.@out.println("handleStartServer(" + clientId + ", " + name + " " + arguments + ") --> " + outstr);
			return outstr;
		}
	}
}
