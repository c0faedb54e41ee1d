/*
 * Keeps one remote connection per SSO key and hands it to one caller at a time. A caller that
 * finds no connection starts a low-priority worker thread to create and initialize one, then
 * blocks on a waiter until the worker stores it or an alarm fires after the application's wait
 * time. putRemoteConnection stores new and returned connections and wakes a waiter for that key,
 * while deleteRemoteConnection and close discard connections. Per-application wait times and
 * attempt counts sit in _hostParams with UNDEFINED_APPLI as fallback, so setAppliParameters must
 * be called before the first request.
 */
namespace com.quavanex.catjwsinfra.catjwsicppdispatcher;

using System.Collections;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using com.quavanex.catjsystem;
using com.ms.vjsharp;
using Thread = java.lang.Thread;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using StringBuffer = java.lang.StringBuffer;

public class RemoteConnectionPool
{
    /// <summary>
    /// A one-shot handshake between a waiting caller and the code that stores its connection.
    /// bNotified records a wake-up even if it comes before waitEvent starts, and the alarm sets
    /// bTimedOut only when nothing woke the caller first.
    /// </summary>
    [JavaInterfaces("1;com/quavanex/catjsystem/CATIAlarmListener;")]
    public class RemoteConnectionWaiting : CATIAlarmListener
    {
        private bool bNotified;

        private bool bTimedOut;

        private int _maxTime;

        [EditorBrowsable(EditorBrowsableState.Never)] private RemoteConnectionPool _outer;

        internal SSOKey _waitKey;

        public RemoteConnectionWaiting(RemoteConnectionPool owner, int maxTime)
        {
            _outer = owner;
            _maxTime = maxTime;
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public virtual void waitEvent()
        {
            // The waiter is queued under the pool lock but waits only after that lock is released,
            // so putRemoteConnection may notify in between; checking bNotified then skips a wait
            // that would last until the alarm.
            if (!bNotified)
            {
                try
                {
                    // The alarm is armed for _maxTime on each wait and is not cancelled; an alarm
                    // that fires later finds bNotified set and does nothing.
                    CATAlarmManager.getInstance().create(_maxTime, this);
                    ObjectImpl.wait(this);
                }
                catch (java.lang.InterruptedException e)
                {
                    // An interrupted wait leaves both flags unset, so the caller looks at the map
                    // again and queues a new waiter.
                    if (_trace.isActivated())
                    {
                        _trace.printStackTrace(e);
                    }
                }
            }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public virtual void notifyEvent()
        {
            bNotified = true;
            ObjectImpl.notify(this);
        }

        public virtual void alarm()
        {
            lock (this)
            {
                if (!bNotified)
                {
                    if (_trace.isActivated())
                    {
                        _trace.println("TimeOut");
                    }
                    bNotified = true;
                    bTimedOut = true;
                    ObjectImpl.notify(this);
                }
            }
        }

        public virtual bool hasTimedOut()
        {
            return bTimedOut;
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

    /// <summary>
    /// Worker thread that builds one connection for one key and stores it through
    /// putRemoteConnection.
    /// </summary>
    public class RemoteConnectionPoolElement : Thread
    {
        private SSOKey _key;

        [EditorBrowsable(EditorBrowsableState.Never)] private RemoteConnectionPool _outer;

        [JavaFlags(0)]
        public RemoteConnectionPoolElement(RemoteConnectionPool owner, SSOKey key)
        {
            _outer = owner;
            _key = key;
            // The counter is only used in the trace.
            _threadIndex++;
            if (_trace.isActivated())
            {
                _trace.println(new StringBuffer().append("new RemoteConnectionPoolElement _threadIndex = ").append(_threadIndex).ToString());
            }
        }

        public override void run()
        {
            string appli = _key.getApplication();
            // The UNDEFINED_APPLI entry is created by setAppliParameters for the first application
            // registered.
            HostMaxParameters hostParam = (HostMaxParameters)_outer._hostParams.get("UNDEFINED_APPLI");
            if (appli != null && _outer._hostParams.containsKey(appli))
            {
                hostParam = (HostMaxParameters)_outer._hostParams.get(appli);
            }
            // maxAttempts is the number of tries; e.g. 3 gives passes with nretry 2, 1 and 0. A
            // null from the factory costs a try plus a one-second sleep, while a failed init costs
            // a try and retries at once. If every try fails, nothing is stored and the waiting
            // caller times out.
            int nretry = hostParam.getMaxAttempts();
            while (nretry > 0)
            {
                nretry += -1;
                if (_trace.isActivated())
                {
                    _trace.println(new StringBuffer().append("running thread - nretry = ").append(nretry).append(" create a new remote connection").ToString());
                }
                IRemoteConnection connection = _outer._factory.createRemoteConnection(_key);
                if (connection == null)
                {
                    try
                    {
                        if (_trace.isActivated())
                        {
                            _trace.println("connection is null: thread will wait for 1000");
                        }
                        Thread.sleep(1000L);
                    }
                    catch (java.lang.InterruptedException ex)
                    {
                        if (_trace.isActivated())
                        {
                            _trace.printStackTrace(ex);
                        }
                    }
                    continue;
                }
                if (_trace.isActivated())
                {
                    _trace.println(new StringBuffer().append("got a connection: ").append(connection.getName()).append(", call it's init method").ToString());
                }
                // init receives the pool's socket manager, host name and port, the key's SSO token
                // and the application's wait time.
                if (connection.init(_outer._mngr, _outer._hostName, _outer._port, _key.getSSOToken(), hostParam.getMaxTimeToWait()))
                {
                    if (_trace.isActivated())
                    {
                        _trace.println("connection initialized; begin service");
                    }
                    // This beginService is matched by the endService at the start of
                    // putRemoteConnection, which leaves the new connection free for the waiter to
                    // take.
                    connection.beginService();
                    if (_trace.isActivated())
                    {
                        _trace.println("put the connection in the hashtable");
                    }
                    _outer.putRemoteConnection(_key, connection);
                    break;
                }
            }
        }

        [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        [JavaFlags(4227077)]
        public override object MemberwiseClone()
        {
            ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }

    private static CATTrace _trace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(RemoteConnectionPool));

    public const string undefAppli = "UNDEFINED_APPLI";

    private static int _threadIndex;

    /// <summary>
    /// Holds one connection per SSOKey, found by key equality. Free and busy connections stay here
    /// until they are deleted or the pool closes.
    /// </summary>
    private java.util.Hashtable _ssokeyToConnection;

    /// <summary>
    /// Holds the waiters of all keys, with the newest at index 0.
    /// </summary>
    private java.util.Stack _waitingQueue;

    private string _hostName;

    private int _port;

    private int _poolSize;

    private IRemoteConnectionFactory _factory;

    private SocketManager _mngr;

    /// <summary>
    /// Set by close; from then on, connections handed to putRemoteConnection are closed instead of
    /// stored.
    /// </summary>
    private bool _bClosed;

    /// <summary>
    /// Maps application name to HostMaxParameters; it stays null until the first setAppliParameters
    /// call.
    /// </summary>
    private java.util.Hashtable _hostParams;

    /// <summary> Same as the three-argument init, with this machine's name as the host the servers call back. </summary>
    public virtual bool init(IRemoteConnectionFactory factory, int poolSize)
    {
        return init(factory, java.net.InetAddress.getLocalHost().getHostName(), poolSize);
    }

    public virtual bool init(IRemoteConnectionFactory factory, string hostName, int poolSize)
    {
        if (_trace.isActivated())
        {
            _trace.println(new StringBuffer().append(" Remoteconnectionpool Init + lastval = ").append(hostName).ToString());
        }
        _factory = factory;
        _poolSize = poolSize;
        _mngr = new SocketManager();
        // When the socket manager fails to start, init returns false before _hostName and _port
        // are set.
        if (!(_mngr.init()))
        {
            return false;
        }
        _hostName = hostName;
        _port = _mngr.getPort();
        return true;
    }

    [MethodImpl(MethodImplOptions.Synchronized)]
    public virtual void close()
    {
        _bClosed = true;
        java.util.Enumeration elements = _ssokeyToConnection.elements();
        while (elements.hasMoreElements())
        {
            IRemoteConnection connection = (IRemoteConnection)elements.nextElement();
            if (_trace.isActivated())
            {
                _trace.println(new StringBuffer().append(connection.getName()).append(" treated requests ").append(connection.getNumberOfTransactions()).append(" mean time ").append(connection.getMeanServiceTime()).ToString());
            }
            connection.close();
        }
        _ssokeyToConnection.clear();
    }

    /// <summary>
    /// Waits for a connection under key, up to maxTime per wait. Each pass checks the map under the
    /// lock: a free connection is started and returned, a busy one ends the loop with null, and a
    /// missing one queues a waiter. After a wake-up that is not a timeout the loop checks again, so
    /// a connection the worker stored is taken on the next pass.
    /// </summary>
    private IRemoteConnection getRemoteConnection(SSOKey key, int maxTime)
    {
        if (_trace.isActivated())
        {
            _trace.println(new StringBuffer().append("getRemoteConnection SSOKey ").append(key).append(" maxTimeToWait ").append(maxTime).ToString());
        }
        RemoteConnectionWaiting waiting;
        IRemoteConnection connection;
        while (true)
        {
            waiting = null;
            lock (this)
            {
                connection = (IRemoteConnection)_ssokeyToConnection.get(key);
                if (connection != null)
                {
                    if (!connection.isFree())
                    {
                        connection = null;
                        break;
                    }
                    if (_trace.isActivated())
                    {
                        _trace.println(new StringBuffer().append("connection ").append(connection.getName()).append(" is free -> BeginService").ToString());
                    }
                    connection.beginService();
                    return connection;
                }
                if (_trace.isActivated())
                {
                    _trace.println("create a new RemoteConnectionWaiting");
                }
                waiting = new RemoteConnectionWaiting(this, maxTime);
                waiting._waitKey = key;
                // Waiters are pushed at index 0, but putRemoteConnection searches from the top for
                // the same key, so the waiter woken is the one for that key queued longest.
                _waitingQueue.insertElementAt(waiting, 0);
                if (_trace.isActivated())
                {
                    _trace.println(new StringBuffer().append("after insert, waiting queue length = ").append(_waitingQueue.size()).ToString());
                }
            }
            waiting.waitEvent();
            if (waiting.hasTimedOut())
            {
                if (_trace.isActivated())
                {
                    _trace.println("the waiting connection has timed out: remove it from the queue");
                }
                lock (this)
                {
                    _waitingQueue.removeElement(waiting);
                }
                if (_trace.isActivated())
                {
                    _trace.println(new StringBuffer().append("after remove, waiting queue length").append(_waitingQueue.size()).ToString());
                }
                // The worker may still store a connection after this timeout, and the next request
                // for the key will find it.
                return null;
            }
        }
        return connection;
    }

    /// <summary>
    /// Marks the connection idle, stores it under its key and wakes one waiter. After close, or
    /// when the key already holds another connection, the connection is closed instead of stored.
    /// </summary>
    public virtual void putRemoteConnection(SSOKey key, IRemoteConnection connection)
    {
        connection.endService();
        lock (this)
        {
            // After close no waiter is woken, so any callers still queued wait until their alarms
            // fire.
            if (_bClosed)
            {
                if (_trace.isActivated())
                {
                    _trace.println("putRemoteConnection after close");
                }
                connection.close();
                return;
            }
            IRemoteConnection stored = (IRemoteConnection)_ssokeyToConnection.get(key);
            // When two workers for the same key finish, the connection stored first stays and the
            // later one is closed; returning the stored connection itself simply stores it again.
            if (stored != null && stored != connection)
            {
                connection.close();
            }
            else
            {
                _ssokeyToConnection.put(key, connection);
            }
        }
        // The search holds the pool lock, under which waiters are queued. Finding no waiter only
        // means nobody is waiting for this key.
        RemoteConnectionWaiting waiting = null;
        lock (this)
        {
            for (int i = _waitingQueue.size() - 1; i >= 0 && waiting == null; i--)
            {
                RemoteConnectionWaiting w = (RemoteConnectionWaiting)_waitingQueue.elementAt(i);
                if (key.Equals(w._waitKey))
                {
                    waiting = w;
                    _waitingQueue.removeElementAt(i);
                }
            }
        }
        // A waiter is woken even when the handed-in connection was closed as surplus; its next
        // look at the map finds the connection already stored.
        if (waiting != null)
        {
            waiting.notifyEvent();
        }
        else
        {
            if (_trace.isActivated())
            {
                _trace.println("putRemoteConnection: waiting queue is empty");
            }
        }
    }

    /// <summary>
    /// Closes the connection and removes whatever is stored under key without taking the pool lock;
    /// Hashtable's own synchronization covers the removal.
    /// </summary>
    public virtual void deleteRemoteConnection(SSOKey key, IRemoteConnection connection)
    {
        if (_trace.isActivated())
        {
            _trace.println(new StringBuffer().append(connection.getName()).append(" dying, number of treated requests ").append(connection.getNumberOfTransactions()).append(" mean time ").append(connection.getMeanServiceTime()).ToString());
        }
        connection.close();
        _ssokeyToConnection.remove(key);
    }

    public virtual IRemoteConnection getRemoteConnection(SSOKey key)
    {
        if (_trace.isActivated())
        {
            _trace.println("getRemoteConnection from the sso key");
        }
        // A stored but busy connection gives null at once, without waiting. When there is no
        // entry, a worker is started and the caller waits; if two callers miss at the same time,
        // each starts a worker and putRemoteConnection closes the surplus connection.
        IRemoteConnection connection = (IRemoteConnection)_ssokeyToConnection.get(key);
        if (connection == null)
        {
            // The worker starts before the caller queues its waiter and may finish first; the
            // private overload then finds the stored connection on its first pass.
            RemoteConnectionPoolElement pe = new RemoteConnectionPoolElement(this, key);
            pe.setPriority(Thread.MIN_PRIORITY);
            pe.start();
            string appli = key.getApplication();
            HostMaxParameters hostParam = (HostMaxParameters)_hostParams.get("UNDEFINED_APPLI");
            // As in the worker thread, a null application keeps the default, since the
            // Hashtable lookup throws on a null key.
            if (appli != null && _hostParams.containsKey(appli))
            {
                hostParam = (HostMaxParameters)_hostParams.get(appli);
            }
            int maxTime = hostParam.getMaxTimeToWait();
            return this.getRemoteConnection(key, maxTime);
        }
        else
        {
            lock (this)
            {
                if (!connection.isFree())
                {
                    return null;
                }
                if (_trace.isActivated())
                {
                    _trace.println(new StringBuffer().append("connection ").append(connection.getName()).append(" is free -> BeginService").ToString());
                }
                connection.beginService();
                return connection;
            }
        }
    }

    public virtual void setHostServer(string servName)
    {
        _hostName = servName;
    }

    public virtual string getHostServer()
    {
        return _hostName;
    }

    public virtual void setAppliParameters(string app, int timeOut, int maxAttempts)
    {
        if (_hostParams == null)
        {
            _hostParams = new java.util.Hashtable();
        }
        string appli;
        // Null and empty names share the UNDEFINED_APPLI entry, and a repeated name keeps the
        // largest timeout and attempt count given for it. The first name registered also seeds
        // UNDEFINED_APPLI. E.g. A(1000,3) then B(500,5) give A=(1000,3), B=(500,5) and a default
        // of (1000,3); a later entry with no application raises the default to (1000,5).
        if (app == null || StringImpl.length(app) == 0)
        {
            appli = "UNDEFINED_APPLI";
        }
        else
        {
            appli = app;
        }
        if (_hostParams.containsKey(appli))
        {
            HostMaxParameters hp = (HostMaxParameters)_hostParams.get(appli);
            if (hp.getMaxTimeToWait() < timeOut)
            {
                hp.setMaxTimeToWait(timeOut);
            }
            if (hp.getMaxAttempts() < maxAttempts)
            {
                hp.setMaxAttempts(maxAttempts);
            }
        }
        else
        {
            _hostParams.put(appli, new HostMaxParameters(timeOut, maxAttempts));
            if (!_hostParams.containsKey("UNDEFINED_APPLI"))
            {
                _hostParams.put("UNDEFINED_APPLI", new HostMaxParameters(timeOut, maxAttempts));
            }
        }
    }

    public RemoteConnectionPool()
    {
        _ssokeyToConnection = new java.util.Hashtable();
        _waitingQueue = new java.util.Stack();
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
