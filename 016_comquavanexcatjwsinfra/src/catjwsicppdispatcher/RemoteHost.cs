/*
 * Holds the connection settings for one remote host (address, port, shell, application,
 * credentials and limits) and uses them to start servers there through a ServerManagerClient.
 * authenticate builds that client and logs in. startServer then reuses the same client with the id
 * that login returned, so the two calls must come in that order on the same instance. Both methods
 * turn a ServerManagerException into a trace and a null result. The count of started instances
 * goes up on each successful start.
 */
namespace com.quavanex.catjwsinfra.catjwsicppdispatcher {
    using System;
    using com.quavanex.catjsystem.catjsymonitor;

    public class RemoteHost {
        /// <summary>
        /// Shared by every RemoteHost; each trace in this class is written only when general
        /// tracing is on.
        /// </summary>
        private static CATIMonitor _monitor = global::com.quavanex.catjsystem.catjsymonitor.CATMonitorMgr.Get("RemoteHost.WS");
        private string _hostName;
        private int _hostPort;
        private int _maxInstances;
        private int _timeOut;
        private int _attempts;
        /// <summary>
        /// Starts at zero. In this class it is raised only by a successful startServer, and
        /// setCurrentInstances can set it directly.
        /// </summary>
        private int _currentInstances;
        private string _applicationName;
        private string _applicationInstance;
        private string _shell;
        private string _argument;
        private string _user;
        private string _password;
        /// <summary>
        /// Null until authenticate runs. Each authenticate call replaces it with a new client, and
        /// startServer uses whichever client is current.
        /// </summary>
        private ServerManagerClient _serverManager;

        /// <summary>
        /// Everything is stored as given with no checks; timeOut, maxInstances and maxAttempts are
        /// only held and reported by this class, not applied by it.
        /// </summary>
        public RemoteHost(string hostName, int hostPort, int maxInstances, string applicationName, string applicationInstance, string shell, string argument, string user, string password, int timeOut, int maxAttempts) {
            _hostName = hostName;
            _hostPort = hostPort;
            _maxInstances = maxInstances;
            _applicationName = applicationName;
            _applicationInstance = applicationInstance;
            _shell = shell;
            _argument = argument;
            _user = user;
            _password = password;
            _timeOut = timeOut;
            _attempts = maxAttempts;
        }

        /// <summary>
        /// The output masks the password, so a trace or log of this string does not expose it.
        /// </summary>
        public override string ToString() {
            java.lang.StringBuffer str = new java.lang.StringBuffer();
            str.append("RemoteHost(host:");
            str.append(_hostName);
            str.append(", port:");
            str.append(_hostPort);
            str.append(", app:");
            str.append(_applicationName);
            str.append(", instance:");
            str.append(_applicationInstance);
            str.append(", shell:");
            str.append(_shell);
            str.append(", user:");
            str.append(_user);
            str.append(", password:");
            str.append("****");
            str.append(", max:");
            str.append(_maxInstances);
            str.append(", timeOut:");
            str.append(_timeOut);
            str.append(", maxAttempts:");
            str.append(_attempts);
            str.append(")");

            return (str.ToString());
        }

        public virtual string getArgument() {
            return _argument;
        }

        public virtual string getHostName() {
            return _hostName;
        }

        public virtual int getHostPort() {
            return _hostPort;
        }

        public virtual int getMaxInstances() {
            return _maxInstances;
        }

        public virtual string getShell() {
            return _shell;
        }

        public virtual int getTimeOut() {
            return _timeOut;
        }

        public virtual int getMaxAttempts() {
            return _attempts;
        }

        public virtual void setArgument(string argument) {
            _argument = argument;
        }

        public virtual void setHostName(string hostName) {
            _hostName = hostName;
        }

        public virtual void setHostPort(int hostPort) {
            _hostPort = hostPort;
        }

        public virtual void setMaxInstances(int maxInstances) {
            _maxInstances = maxInstances;
        }

        public virtual void setShell(string shell) {
            _shell = shell;
        }

        public virtual void setTimeOut(int timeOut) {
            _timeOut = timeOut;
        }

        public virtual void setMaxAttempts(int maxAttempts) {
            _attempts = maxAttempts;
        }

        public virtual string getApplication() {
            return (_applicationName);
        }

        public virtual void setApplication(string appli) {
            _applicationName = appli;
        }

        public virtual string getApplicationInstance() {
            return (_applicationInstance);
        }

        public virtual void setApplicationInstance(string inst) {
            _applicationInstance = inst;
        }

        public virtual string getPassword() {
            return (_password);
        }

        public virtual string getUser() {
            return (_user);
        }

        public virtual void setPassword(string password) {
            _password = password;
        }

        public virtual void setUser(string user) {
            _user = user;
        }

        public virtual int getCurrentInstances() {
            return (_currentInstances);
        }

        public virtual void setCurrentInstances(int currentInstances) {
            _currentInstances = currentInstances;
        }

        /// <summary>
        /// The client is built with useSocket false, so requests go through the HTTP URL path. The
        /// login passes crypt false, so the password is only URL-escaped and code=1 is added. The
        /// client either returns a non-null id or throws, so a null result here means the server
        /// reported an error, gave a reply without a client id, or could not be reached.
        /// </summary>
        public virtual string authenticate() {
            try {
                _serverManager = new ServerManagerClient(getHostName(), getHostPort(), false);
                string cid = _serverManager.authenticate(getUser(), getPassword(), false);

                return (cid);
            }
            catch (ServerManagerException ex) {
                if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                    _monitor.traceText("RemoteHost.authenticate fault");
                }
                // the host is considered dead. the caller must handle this (null-result)
            }

            return (null);
        }

        /// <summary>
        /// Requires a prior successful authenticate, because _serverManager is created there, and a
        /// non-null parms. Each value gets a generated name: for parms {"-a", "b"} the names are
        /// "arg0" and "arg1", giving "&amp;arg0=-a&amp;arg1=b" in the request. Because argv and
        /// parms have the same length, the client's size check cannot fail.
        /// </summary>
        public virtual string startServer(string clientId, string[] parms) {
            try {
                int argc = parms.Length;
                string[] argv = new string[argc];
                for (int i = 0; i < argv.Length; i++) {
                    argv[i] = "arg" + i;
                }
                string serverId = _serverManager.startServer(clientId, getShell(), argv, parms);
                // Reached only after a server id came back, so a failed start leaves the count
                // unchanged.
                _currentInstances++;

                return (serverId);
            }
            catch (ServerManagerException ex) {
                if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                    _monitor.traceText("RemoteHost.startServer fault");
                }
                // The id is set only when the server sent an errorId; protocol and i/o failures
                // come through the one-argument constructor and leave it null.
                String eid = ex.getErrorId();
                if (eid != null) {
                    if (eid.Equals("Message_23")) {
                        clientId = null;
                    }
                }

                // the host is considered dead. the caller must handle this (null-result)
            }

            return (null);
        }
    }
}
