/*
 * Sends commands to a server manager as HTTP GET requests whose path carries the command and its
 * URL-escaped parameters. The reply body holds "?"-separated key=value pairs between <HTML> and
 * </HTML>. authenticate, startServer and stopServer each build a request and pass it to
 * _callServer, which uses a raw socket or an HttpURLConnection according to the constructor flag.
 * Each reply is parsed with _toKeyValuePairs. A missing expected key, or an error key on stop,
 * goes to _handleProtocolError, and i/o failures go to _handleCommunicationError; both throw
 * ServerManagerException. Each call opens its own connection.
 */
namespace com.quavanex.catjwsinfra.catjwsicppdispatcher {
    using System;
    using com.quavanex.catjsystem.catjsymonitor;

    public partial class ServerManagerClient {
        public const string AS_HOST_OPTION = "-as_host";
        public const string AS_PORT_OPTION = "-as_port";
        public const string AS_TOKEN_OPTION = "-as_token";
        public const string AS_CONNECTION_OPTION = "-as_connection";

        private string _host;
        private int _port;
        private bool _useSocket;
        private const string CONTENT_LENGTH_HEADER = "Content-Length: ";
        private static CATIMonitor _monitor = global::com.quavanex.catjsystem.catjsymonitor.CATMonitorMgr.Get("ServerManagerClient.WS");

        /// <summary>
        /// Defaults to the raw socket transport.
        /// </summary>
        public ServerManagerClient(string host, int port)
            : this(host, port, true) {
        }

        public ServerManagerClient(string host, int port, bool useSocket) {
            _host = host;
            _port = port;

            _useSocket = useSocket;
        }

        /// <summary>
        /// With crypt true the password is base64 encoded and no code parameter is sent; with crypt
        /// false it is only escaped and code=1 is added. A null user or password escapes to null,
        /// which C# string concatenation turns into an empty value, as in "user=&amp;pwd=". Returns
        /// a non-null client id or throws, because _handleProtocolError never returns.
        /// </summary>
        public virtual string authenticate(string user, string passwd, bool crypt) {
            if (crypt) {
                passwd = _cryptPassword(passwd);
            }

            string command = "/Authenticate" +
                             "?" + "user=" + _encodeValue(user) +
                             "&" + "pwd=" + _encodeValue(passwd);
            if (!crypt) {
                command = command + "&" + "code=1";
            }

            string response = _callServer(command);
            java.util.Hashtable map = _toKeyValuePairs(response);
            string clientId = (string)map.get("clientId");
            if (clientId == null) {
                _handleProtocolError(response);
            }

            return (clientId);
        }

        /// <summary>
        /// Null name or value arrays count as empty, and arrays of unequal length are rejected
        /// before any request is sent. Each pair is added in order as &amp;name=value, both sides
        /// escaped, after the clientId and name parameters. The reply must hold serverId; otherwise
        /// the error it carries is thrown.
        /// </summary>
        public virtual string startServer(string clientId, string serverName, string[] argNames, string[] argValues) {
            if (argNames == null) {
                argNames = new string[0];
            }
            if (argValues == null) {
                argValues = new string[0];
            }
            if (argNames.Length != argValues.Length) {
                throw new java.lang.IllegalArgumentException("arguments names and argument value lists have different sizes");
            }
            java.lang.StringBuffer command = new java.lang.StringBuffer();
            command.append("/StartServer");
            command.append("?" + "clientId" + "=");
            command.append(_encodeValue(clientId));
            command.append("&" + "name" + "=");
            command.append(_encodeValue(serverName));
            for (int i = 0; i < argNames.Length; i++) {
                command.append("&");
                command.append(_encodeValue(argNames[i]));
                command.append("=");
                command.append(_encodeValue(argValues[i]));
            }

            string response = _callServer(command.ToString());

            java.util.Hashtable map = _toKeyValuePairs(response);

            string returnedValue = (string)map.get("serverId");
            if (returnedValue == null) {
                _handleProtocolError(response);
            }

            return (returnedValue);
        }

        /// <summary>
        /// Success is judged by the absence of an error key, not by a returned value. Any reply
        /// without one, an empty body included, counts as stopped.
        /// </summary>
        public virtual void stopServer(string clientId, string serverId) {
            string command = "/StopServer" +
                             "?" + "serverId" + "=" + _encodeValue(serverId) +
                             "&" + "clientId" + "=" + _encodeValue(clientId);

            string response = _callServer(command);

            java.util.Hashtable map = _toKeyValuePairs(response);

            string error = (string)map.get("error");
            if (error != null) {
                _handleProtocolError(response);
            }
        }

        /// <summary>
        /// Uses RFC 3986 escaping, so a space becomes %20 and "&amp;", "=" and "?" inside a value
        /// are escaped and cannot split the request's parameters.
        /// </summary>
        private static string _encodeValue(string value) {
            if (value == null) {
                return (null);
            }

            return (Uri.EscapeDataString(value));
        }

        /// <summary>
        /// Takes the text between the first &lt;HTML&gt; and the first &lt;/HTML&gt;, splits it on
        /// "?", and keeps each piece that contains "=", splitting at its first "=". Pieces without
        /// "=" are dropped, a repeated key keeps its last value, and values are not unescaped.
        /// Example: "&lt;HTML&gt;?clientId=42?x=a=b&lt;/HTML&gt;" yields clientId→"42" and x→"a=b".
        /// Without both markers the map is empty.
        /// </summary>
        private static java.util.Hashtable _toKeyValuePairs(string response) {
            java.util.Hashtable map = new java.util.Hashtable();
            string htmlCode = "<HTML>";
            int start = response.IndexOf(htmlCode);
            if (start != -1) {
                int end = response.IndexOf("</HTML>");
                if (end != -1) {
                    java.util.StringTokenizer st = new java.util.StringTokenizer(response.Substring(start + htmlCode.Length,(end) - (start + htmlCode.Length)),"?");
                    while (st.hasMoreTokens()) {
                        string var = st.nextToken();
                        int index = var.IndexOf("=");
                        if (index != -1) {
                            string key = var.Substring(0, (index) - (0));
                            string val = var.Substring(index + 1);
                            map.put(key, val);
                        }
                    }
                }
            }

            return (map);
        }

        /// <summary>
        /// Always throws. With an errorId in the reply it carries the server's id and message;
        /// otherwise it throws a "protocol error:" exception holding the whole reply.
        /// </summary>
        private void _handleProtocolError(string response) {
            java.util.Hashtable map = _toKeyValuePairs(response);

            string errorId = (string)map.get("errorId");
            string errorMsg = (string)map.get("errorMsg");

            // si on a recu des infos d'erreurs, on les memorise
            if (errorId != null) {
                throw new ServerManagerException(errorId, errorMsg);
            }

            // sinon on lance une ServerManagerException d'erreur de protocole
            // N.B. : ce cas ne devrait plus se produire, normalement si erreur,
            // ServerManager renvoie systematiquement errorId+errorMsg
            throw new ServerManagerException("protocol error:" + response);
        }

        /// <summary>
        /// Always throws after the optional trace, so the code after the callers' catch blocks runs
        /// only when no i/o error occurred.
        /// </summary>
        private void _handleCommunicationError(java.io.IOException exception) {
            if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                    java.io.StringWriter sw = new java.io.StringWriter();
                    java.io.PrintWriter pw = new java.io.PrintWriter(sw);
                    exception.printStackTrace(pw);
                    _monitor.traceText("SSOUtilities initialization error: " + sw.ToString());
                }
            }
            throw new ServerManagerException("i/o error:" + exception.getMessage());
        }

        /// <summary>
        /// The password as sent when it is not in clear (no "code=1" in the request): base64 of its
        /// UTF-8 bytes.
        /// </summary>
        private static string _cryptPassword(string passwd) {
            if (passwd == null) {
                return (null);
            }
            return (Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(passwd)));
        }

        /// <summary>
        /// Reads the status line and headers of an HTTP reply up to the empty line and returns the
        /// Content-Length value; -1 when the status is not 200 or no length is given.
        /// </summary>
        private int _readHeaders(java.io.BufferedReader reader) {
            // The status check only looks for " 200" somewhere in the line, as in "HTTP/1.1 200
            // OK". A null status (stream already ended) also gives -1. All header lines are
            // consumed either way, and a Content-Length that is not an integer makes parseInt
            // throw.
            string status = reader.readLine();
            if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                _monitor.traceText(status);
            }
            int length = -1;
            for (string line = reader.readLine(); line != null && line.Length > 0; line = reader.readLine()) {
                if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                    _monitor.traceText(line);
                }
                if (line.StartsWith(CONTENT_LENGTH_HEADER, StringComparison.OrdinalIgnoreCase)) {
                    length = java.lang.Integer.parseInt(line.Substring(CONTENT_LENGTH_HEADER.Length).Trim());
                }
            }
            if (status == null || status.IndexOf(" 200") < 0) {
                return (-1);
            }
            return (length);
        }

        /// <summary>
        /// The transport is fixed at construction; both paths return the raw reply text for
        /// _toKeyValuePairs.
        /// </summary>
        private string _callServer(string request) {
            if (_useSocket) {
                return (_callServerSocket(request));
            }
            else {
                return (_callServerHTTP(request));
            }
        }

        /// <summary>
        /// Masks the value after the first "pwd=" up to the next "&amp;" or the end:
        /// "/Authenticate?user=u&amp;pwd=abc&amp;code=1" becomes
        /// "/Authenticate?user=u&amp;pwd=****&amp;code=1".
        /// </summary>
        private static string _hidePassword(string request) {
            int start = request.IndexOf("pwd=");
            if (start == -1) {
                return (request);
            }
            start += 4;
            int end = request.IndexOf("&", start);
            if (end == -1) {
                end = request.Length;
            }

            return (request.Substring(0, start) + "****" + request.Substring(end));
        }

        private string _callServerSocket(string request) {
            // The command string is used directly as the request target, so its parameters rely on
            // _encodeValue for escaping.
            string line1 = "GET " + request + " HTTP/1.1";
            string line2 = "User-Agent: DS-Webtop";
            string line3 = "Connection: Keep-Alive";

            java.lang.StringBuffer sb = new java.lang.StringBuffer();

            try {
                java.net.Socket sock = new java.net.Socket(_host, _port);

                java.io.PrintWriter writer = new java.io.PrintWriter(sock.getOutputStream());
                java.io.BufferedReader reader = new java.io.BufferedReader(new java.io.InputStreamReader(sock.getInputStream()));

                if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                    _monitor.traceText("--- Begin request");
                    _monitor.traceText(_hidePassword(line1));
                    _monitor.traceText(line2);
                    _monitor.traceText(line3);
                    _monitor.traceText("--- End request");
                }

                writer.println(line1);
                writer.println(line2);
                writer.println(line3);
                writer.println();
                writer.flush();

                if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                    _monitor.traceText("--- Begin response");
                }
                // A -1 here becomes an IOException, so a non-200 reply or one without
                // Content-Length is reported like any other i/o failure.
                int len = _readHeaders(reader);
                if (len == -1) {
                    throw new java.io.IOException("Invalid HTTP headers");
                }

                char[] cbuf = new char[len];

                // A single read() may return fewer than len characters, so reading goes on until
                // the body is complete or the stream ends.
                int total = 0;
                while (total < len) {
                    int n = reader.read(cbuf, total, len - total);
                    if (n == -1) {
                        break;
                    }
                    total += n;
                }
                // If the stream ended early, only the characters actually read are kept, and a
                // short body is returned without error.
                sb.append(cbuf, 0, total);
                if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                    _monitor.traceText(new string(cbuf, 0, total));
                }

                if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                    _monitor.traceText("--- End response");
                }

                // The socket is closed after this one reply, whatever the Keep-Alive header said.
                reader.close();
                writer.close();
                sock.close();
            }
            catch (java.io.IOException ex) {
                _handleCommunicationError(ex);
            }

            if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                _monitor.traceText("Sending:\n" + _hidePassword(request));
                _monitor.traceText("Receiving: " + sb.ToString());
            }

            return (sb.ToString());
        }

        private string _callServerHTTP(string request) {
            if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                _monitor.traceText("--- Begin request");
                _monitor.traceText("GET " + _hidePassword(request) + " HTTP/1.1" + "\n\n");
                _monitor.traceText("--- End request");
            }

            // avec URL http:
            java.lang.StringBuffer sb = new java.lang.StringBuffer();

            try {
                // Builds an http URL from host, port and the command as path and query. The body
                // is read line by line, and each line ends with "\n" in the result.
                java.net.URL url = new java.net.URL("http", _host, _port, request);
                java.net.HttpURLConnection conn = (java.net.HttpURLConnection)url.openConnection();
                java.io.BufferedReader br = new java.io.BufferedReader(new java.io.InputStreamReader(conn.getInputStream()));
                if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                    _monitor.traceText("--- Begin response");
                }
                string line;
                while ((line = br.readLine()) != null) {
                    sb.append(line);
                    sb.append("\n");
                    if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                        _monitor.traceText(line);
                    }
                }

                br.close();
                if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                    _monitor.traceText("--- End response");
                }
            }
            catch (java.net.MalformedURLException ex) {
                // A malformed URL only prints the stack trace, so the empty buffer is returned.
                // authenticate and startServer then find no expected key and throw a protocol
                // error, while stopServer treats the empty reply as success.
                ex.printStackTrace();
            }
            catch (java.io.IOException ex) {
                _handleCommunicationError(ex);
            }

            return (sb.ToString());
        }
    }
}
