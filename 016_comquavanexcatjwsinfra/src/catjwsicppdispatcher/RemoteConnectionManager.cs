/*
 * Routes a servlet request to a remote C++ application server and streams the reply back to the
 * client. The manager is built on first use. It either sets up one simulated localhost host or
 * reads a ServerPool.xml host list, then creates a RemoteConnectionPool whose Factory picks a
 * configured host for each SSO key. sendAndReceive builds the key and borrows a connection from
 * the pool. It then writes a header line and the chunked request body, reads a '!'-separated
 * status line and the chunked reply, and either returns the connection to the pool or discards it.
 */
namespace com.quavanex.catjwsinfra.catjwsicppdispatcher;

using System;
using System.ComponentModel;
using System.IO;
using System.Runtime.CompilerServices;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
using com.ms.vjsharp;
using Thread = System.Threading.Thread;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using StringBuffer = java.lang.StringBuffer;

public class RemoteConnectionManager
{
    /// <summary>
    /// Handed to the pool, whose worker threads call createRemoteConnection with the key a caller
    /// is waiting on; a null result makes the worker sleep and try again.
    /// </summary>
    public class Factory : IRemoteConnectionFactory
    {
        [EditorBrowsable(EditorBrowsableState.Never)]
        private RemoteConnectionManager _outer;

        public virtual IRemoteConnection createRemoteConnection(SSOKey key)
        {
            RemoteHost remoteHost = null;
            // Every host is examined and the loop never breaks, so when several hosts match, the
            // last one in list order is used; e.g. two hosts that both name application X give the
            // second.
            java.util.Enumeration hosts = _outer._servers.getChildren();
            while (hosts.hasMoreElements())
            {
                RemoteHost host = (RemoteHost)hosts.nextElement();
                // A host that names an application serves only that application. The instance is
                // compared only when _user is null: keys built from the fixed credentials carry
                // none, and the simulation's host names no application.
                if (_outer._user == null && (!(host.getApplication().Equals(key.getApplication())) || !(host.getApplicationInstance().Equals(key.getInstance())))
                    || host.getApplication() != null && !(host.getApplication().Equals(key.getApplication())))
                {
                    continue;
                }
                remoteHost = host;
            }
            IRemoteConnection connection = null;
            if (remoteHost != null)
            {
                // The key's SSO credentials are written onto the shared host object, so every later
                // connection to this host sees whichever key last passed through here. With fixed
                // credentials the host keeps its own configured user and password.
                if (_outer._user == null)
                {
                    remoteHost.setUser(key.getUser());
                    remoteHost.setPassword(key.getPassword());
                }
                connection = new RemoteConnection();
                // When mapHost fails the factory returns null, which the pool's worker counts as a
                // failed attempt.
                if (!(connection.mapHost(remoteHost)))
                {
                    connection = null;
                }
            }
            return connection;
        }

        public Factory(RemoteConnectionManager owner)
        {
            _outer = owner;
        }

        [JavaFlags(4227077)]
        [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public virtual object MemberwiseClone()
        {
            ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }

        [JavaFlags(4227073)]
        public override string ToString()
        {
            return ObjectImpl.jloToString(this);
        }
    }

    public class Servers
    {
        private java.util.Vector _hosts;
        private int _poolSize;

        /// <summary>
        /// The defaults assigned first are replaced at once by the arguments, so the stored values
        /// are exactly the caller's.
        /// </summary>
        public Servers(java.util.Vector hosts, int poolSize)
        {
            _hosts = new java.util.Vector();
            _poolSize = 5;
            _hosts = hosts;
            _poolSize = poolSize;
        }

        /// <summary>
        /// Reads ServerPool.xml: the root's poolSize attribute (5 when absent) and one child per
        /// host with the attributes name, port, maxInstances, application, instance, shell,
        /// argument, user, password, timeOut and maxAttempts.
        /// </summary>
        public static Servers fromXML(XmlElement root)
        {
            java.util.Vector hosts = new java.util.Vector();
            java.util.Enumeration children = root.getChildren();
            // Child nodes that are not elements are skipped, and a null child enumeration yields
            // an empty host list.
            while (children != null && children.hasMoreElements())
            {
                object child = children.nextElement();
                if (!(child is XmlElement))
                    continue;
                XmlElement e = (XmlElement)child;
                hosts.addElement(new RemoteHost(e.getAttributeValue("name"), intValue(e, "port", 0), intValue(e, "maxInstances", 1),
                    e.getAttributeValue("application"), e.getAttributeValue("instance"), e.getAttributeValue("shell"), e.getAttributeValue("argument"),
                    e.getAttributeValue("user"), e.getAttributeValue("password"), intValue(e, "timeOut", 1000000), intValue(e, "maxAttempts", 3)));
            }
            return new Servers(hosts, intValue(root, "poolSize", 5));
        }

        private static int intValue(XmlElement e, string name, int defaultValue)
        {
            string value = e.getAttributeValue(name);
            // A missing or empty attribute gives the default; any other text goes to
            // Integer.parseInt, which throws on non-numeric input.
            return (value == null || value.Length == 0) ? defaultValue : java.lang.Integer.parseInt(value);
        }

        public virtual java.util.Enumeration getChildren()
        {
            return _hosts.elements();
        }

        public virtual int getPoolSize()
        {
            return _poolSize;
        }

        [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        [JavaFlags(4227077)]
        public virtual object MemberwiseClone()
        {
            ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }

        [JavaFlags(4227073)]
        public override string ToString()
        {
            return ObjectImpl.jloToString(this);
        }
    }

    private static CATTrace _trace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(RemoteConnectionManager));

    private const string httpServ = "HTTP.Server";

    private const string httpSess = "HTTP.Session";

    /// <summary>
    /// Created by the first getInstance call; that call also reads the configuration and starts the
    /// pool's socket manager.
    /// </summary>
    private static RemoteConnectionManager instance;

    private Servers _servers;

    [JavaFlags(4)] public RemoteConnectionPool _pool;

    /// <summary>
    /// When both _user and _password are non-null, sendAndReceive builds every key from them
    /// instead of looking up per-application credentials. In that case the factory filters hosts
    /// only by application and keeps each host's own credentials.
    /// </summary>
    private string _user;

    private string _password;

    public static RemoteConnectionManager getInstance()
    {
        if (instance == null)
        {
            instance = new RemoteConnectionManager();
        }
        return instance;
    }

    private RemoteConnectionManager()
    {
        // Simulation mode is chosen only when this system property equals "true", ignoring case;
        // any other value, including none, reads ServerPool.xml.
        if (StringImpl.equalsIgnoreCase("true", java.lang.System.getProperty("CATJWS_SIMULATION_SERVER")))
        {
            string pool;
            // Only an explicit "false" selects CppServer1; a missing property selects CppServer2.
            if (StringImpl.equalsIgnoreCase("false", java.lang.System.getProperty("com.quavanex.catjwsinfratst.catmainserverlight")))
            {
                pool = "CppServer1";
                _trace.println("Using CATInteractiveApplication based server");
            }
            else
            {
                pool = "CppServer2";
                _trace.println("Using CATMainServerLight based server");
            }

            _pool = new RemoteConnectionPool();
            _pool.init(new RemoteConnectionManager.Factory(this), 1);
            // The pool name is registered as the application and also seeds the UNDEFINED_APPLI
            // defaults. Because _user is set and the simulated host names no application, the
            // factory matches every key to this one host.
            _pool.setAppliParameters(pool, 1000000, 3);
            _user = "lambda";
            _password = "beta";
            RemoteHost host = new RemoteHost("localhost", 4004, 1, null, null, pool, null, "lambda", "beta", 1000000, 3);
            java.util.Vector hosts = new java.util.Vector();
            hosts.addElement(host);
            _servers = new Servers(hosts, 1);
        }
        else
        {
            // Null when no install path entry holds a readable ServerPool.xml.
            java.io.File configFile = getServerManagerConfig();
            try
            {
                java.io.FileReader configReader = new java.io.FileReader(configFile);
                XmlElement root = (XmlElement)XmlElement.xmlApplication.readXmlStream(configReader);
                _servers = Servers.fromXML(root);
                if (_trace.isActivated())
                {
                    _trace.println(new StringBuffer().append("poolSize ").append(_servers.getPoolSize()).ToString());
                }
                string defaultHost = "";
                CATSession ses = CATSession.getCurrentSession();
                if (ses != null)
                {
                    string address = (string)ses.getProperty(httpServ);
                    java.util.StringTokenizer st = new java.util.StringTokenizer(address, "/");

                    if (StringImpl.length(address) > 0)
                    {
                        while (st.hasMoreTokens())
                        {
                            defaultHost = st.nextToken();
                        }
                        int idx = StringImpl.indexOf(defaultHost, ":");
                        if (idx >= 0 && idx < StringImpl.length(defaultHost))
                        {
                            defaultHost = StringImpl.substring(defaultHost, 0, idx);
                        }
                    }
                }
                _pool = new RemoteConnectionPool();
                // A non-empty derived host becomes the pool's host name; otherwise the pool uses
                // this machine's name.
                if (StringImpl.length(defaultHost) > 0)
                {
                    _pool.init(new RemoteConnectionManager.Factory(this), defaultHost, _servers.getPoolSize());
                }
                else
                {
                    _pool.init(new RemoteConnectionManager.Factory(this), _servers.getPoolSize());
                }
                // Each host registers its application's timeout and attempt count. _user and
                // _password end up holding the values from the last host; they make the keys'
                // fixed credentials, while each host signs in with its own.
                java.util.Enumeration hs = _servers.getChildren();
                while (hs.hasMoreElements())
                {
                    RemoteHost host = (RemoteHost)hs.nextElement();
                    _user = host.getUser();
                    _password = host.getPassword();
                    string app = host.getApplication();
                    int time = host.getTimeOut();
                    int att = host.getMaxAttempts();
                    _pool.setAppliParameters(app, time, att);
                    if (_trace.isActivated())
                    {
                        _trace.println(host.ToString());
                    }
                }
            }
            catch (java.io.FileNotFoundException e)
            {
                // Only a missing file is handled here, and it is just printed; fields not yet
                // assigned at that point stay null.
                e.printStackTrace();
            }
        }
    }

    /// <summary>
    /// Returns the first readable resources/server/ServerPool.xml found under the CATInstallPath
    /// entries, taken in order. It returns null when there is no current environment or no entry
    /// holds such a file.
    /// </summary>
    private java.io.File getServerManagerConfig()
    {
        java.io.File file = null;
        CATEnvironment env = CATServiceUtilities.getInstance().getCurrentEnvironment();
        if (env != null)
        {
            string path = env.getValue("CATInstallPath", null);
            java.util.StringTokenizer pt = new java.util.StringTokenizer(path, java.io.File.pathSeparator);
            while (pt.hasMoreTokens())
            {
                string appPath = pt.nextToken();
                java.io.File serverPoolFile = new java.io.File(appPath, new StringBuffer().append("resources").append(java.io.File.separator).append("server").append(java.io.File.separator).append("ServerPool.xml").ToString());
                if (_trace.isActivated())
                {
                    _trace.println(new StringBuffer().append("Reading: ").append(serverPoolFile.getAbsolutePath()).ToString());
                }
                if (serverPoolFile.exists() && serverPoolFile.canRead())
                {
                    file = serverPoolFile;
                    break;
                }
            }
        }
        if (_trace.isActivated())
        {
            if (file != null)
            {
                _trace.println(new StringBuffer().append("Loaded: ").append(file.getAbsolutePath()).ToString());
            }
            else
            {
                _trace.println("Unable to find ServerPool.xml file");
            }
        }
        return file;
    }

    /// <exception cref="java.io.IOException">java/io/IOException;</exception>
    [JavaThrownExceptions("1;java/io/IOException;")]
    public virtual void sendAndReceive(ServiceDescriptor iDescriptor, CATServletRequest iRequest)
    {
        string targetApplication = iDescriptor.getCppApplication();
        string targetInstance = "";
        string SSO_TOKEN = SSOUtilities.getAuthenticationCredential();
        SSOKey ssokey;
        string sessionID = null;
        CATSession ses = CATSession.getCurrentSession();
        if (ses != null)
        {
            sessionID = (string)ses.getProperty(httpSess);
        }
        if (targetApplication == null)
        {
            // UNDEFINED_APPLI is the same name the pool uses for its default parameters.
            targetApplication = "UNDEFINED_APPLI";
        }
        // Both fixed credentials must be present to skip the per-application lookup; the key then
        // carries an empty instance.
        if (_user != null && _password != null)
        {
            ssokey = new SSOKey(targetApplication, targetInstance, _user, _password, SSO_TOKEN, sessionID);
        }
        else
        {
            object[] properties = SSOUtilities.getCredentialsForApplication(targetApplication, targetInstance);
            // targetInstance starts empty, so on this path the instance always comes from
            // getInstanceName; a null result throws.
            if (targetInstance == null || StringImpl.length(targetInstance) == 0)
            {
                targetInstance = SSOUtilities.getInstanceName(properties);
            }
            if (targetInstance == null)
            {
                throw new java.lang.RuntimeException("No Application Instance available");
            }
            string user = SSOUtilities.getValue(properties, "User");
            string password = SSOUtilities.getValue(properties, "Password");
            ssokey = new SSOKey(targetApplication, targetInstance, user, password, SSO_TOKEN, sessionID);
        }
        if (_trace.isActivated())
        {
            _trace.println(new StringBuffer().append("Getting connection for ").append(ssokey).ToString());
        }
        // The pool returns null when the key's connection is busy, or when no connection arrives
        // within the application's wait time; either way the request fails here.
        IRemoteConnection connection = _pool.getRemoteConnection(ssokey);
        if (connection == null)
        {
            if (_trace.isActivated())
            {
                _trace.println("no remote connection established");
            }
            throw new java.lang.RuntimeException("No remote server available");
        }
        connection.setSSOKey(ssokey);
        try
        {
            if (_trace.isActivated())
            {
                _trace.println("new remote connection established");
                _trace.println("getting the input Stream");
            }
            java.io.InputStream inputControl = connection.getInputStream();
            if (_trace.isActivated())
            {
                _trace.println("getting the output Stream");
            }
            java.io.OutputStream request = connection.getOutputStream();
            // Each request starts with the single byte 82, followed by one line
            // "contentType!requestURI!descriptorId" that ends in '\n'.
            request.write(82);
            StringBuffer buffer = new StringBuffer();
            buffer.append(iRequest.getContentType()).append('!');
            buffer.append(iRequest.getRequestURI()).append('!');
            buffer.append(iDescriptor.getId()).append('\n');
            if (_trace.isActivated())
            {
                _trace.println(new StringBuffer().append("controls ").append(connection.getName()).append(" ").append(buffer).ToString());
            }
            request.write(StringImpl.getBytes(buffer.ToString()));
            java.io.InputStream input = iRequest.getInput();
            // The body is copied in 1024-byte reads through CATChunkedOutputStream. The loop ends
            // on the first read that returns 0 or less, and endOfStream then marks the end for the
            // server.
            CATChunkedOutputStream @out = new CATChunkedOutputStream(request);
            int size = 1024;
            sbyte[] buf = new sbyte[size];
            if (_trace.isActivated())
            {
                _trace.println("Sending data to server...");
            }
            while (true)
            {
                int l = input.read(buf);
                if (l > 0)
                {
                    @out.write(buf, 0, l);
                    continue;
                }
                @out.endOfStream();
                break;
            }
            if (_trace.isActivated())
            {
                _trace.println("... done");
            }
            System.Text.StringBuilder respBuffer = new System.Text.StringBuilder();
            int ret;
            // The reply's first line is read byte by byte from the control stream up to byte 10,
            // which is dropped; end of stream also ends it. Its '!'-separated fields are the
            // status code, the content type, then header lines, e.g. "200!text/html!connection:
            // close".
            while ((ret = inputControl.read()) != -1)
            {
                if (ret != 10)
                {
                    respBuffer.Append((char)ret);
                    continue;
                }
                break;
            }
            java.util.StringTokenizer st = new java.util.StringTokenizer(respBuffer.ToString(), "!");

            int statusCode = java.lang.Integer.parseInt(st.nextToken());
            string contentType = st.nextToken();
            if (_trace.isActivated())
            {
                _trace.println(new StringBuffer().append("Status ").append(statusCode).append(" contentType ").append(contentType).ToString());
            }
            iRequest.setContentType(contentType);
            // A non-200 status is reported through sendError, but the reply body below is still
            // read and copied.
            if (statusCode != 200)
            {
                iRequest.sendError(statusCode, null);
            }
            bool keepConnectionOpen = true;
            while (st.hasMoreTokens())
            {
                string nextHeader = st.nextToken();
                if (_trace.isActivated())
                {
                    _trace.println(new StringBuffer().append("header received ").append(nextHeader).ToString());
                }
                // Only a header equal to "connection: close", ignoring case, makes the connection
                // be discarded; any headers after it are not examined.
                if (StringImpl.equalsIgnoreCase(nextHeader, "connection: close"))
                {
                    keepConnectionOpen = false;
                    break;
                }
            }
            java.io.OutputStream output = iRequest.getOutput();
            // The chunked reply body follows the status line on the same control stream.
            CATChunkedInputStream @in = new CATChunkedInputStream(inputControl);
            if (_trace.isActivated())
            {
                _trace.println("Sending data to client...");
            }
            while (true)
            {
                int l = @in.read(buf);
                if (l > 0)
                {
                    output.write(buf, 0, l);
                    continue;
                }
                if (_trace.isActivated())
                {
                    _trace.println("... done");
                }
                // Once the reply is drained, the connection either goes back to the pool, which
                // also wakes a waiter for this key, or is closed and its key removed.
                if (keepConnectionOpen)
                {
                    _pool.putRemoteConnection(ssokey, connection);
                }
                else
                {
                    _pool.deleteRemoteConnection(ssokey, connection);
                }
                break;
            }
        }
        catch (java.io.IOException ex)
        {
            if (_trace.isActivated())
            {
                _trace.printStackTrace(ex);
                _trace.println(new StringBuffer().append("deleting ").append(connection.getName()).ToString());
            }
            // Any I/O failure during the exchange closes the connection and removes its key from
            // the pool; the exception is not rethrown.
            _pool.deleteRemoteConnection(ssokey, connection);
        }
    }

    public virtual void setHostServer(string servName)
    {
        // Only connections that the pool initializes after this call receive the new host name.
        _pool.setHostServer(servName);
    }

    [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
    [JavaFlags(4227077)]
    public virtual object MemberwiseClone()
    {
        ObjectImpl.clone(this);
        return base.MemberwiseClone();
    }

    [JavaFlags(4227073)]
    public override string ToString()
    {
        return ObjectImpl.jloToString(this);
    }
}
