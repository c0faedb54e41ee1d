/*
 * Opens a server socket on the first free port in a range of ten and serves each connection on its
 * own thread. A daemon listener thread accepts connections. Each connection becomes a
 * CATMonitorSocketClient that registers itself with CATMonitorManager as a listener, reads
 * length-prefixed UTF commands and passes them to executeCommand, and sends replies through
 * writeToClient. close shuts down the clients, then the server socket, then the listener thread,
 * in that order.
 */
using System;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using java.io;
using java.net;
using java.util;

namespace com.quavanex.catjsystem.catjsymonitor
{
    public class CATMonitorSocketManager
    {
        /// <summary>
        /// Null before open succeeds and once close starts; the listener thread checks it to know
        /// when to stop.
        /// </summary>
        private java.net.ServerSocket serverSocket;
        private java.lang.Thread connectionListener;
        /// <summary>
        /// Live clients; each one adds itself in its constructor and removes itself when its
        /// reading loop ends.
        /// </summary>
        private Vector connectedClients;
        /// <summary>
        /// When set, exceptions that are otherwise swallowed get their stack traces printed.
        /// </summary>
        public static bool debug;
        
        public CATMonitorSocketManager()
        {
            connectedClients = new Vector();
        }

        public virtual bool open(int port)
        {
            int tryport = port;
            // Tries port through port + 9, e.g. 7300 to 7309.
            for (; tryport < port + 10; tryport++)
            {
                try
                {
                    serverSocket = new java.net.ServerSocket(tryport);
                    // listening port found
                    port = tryport;
                    break;
                }
                catch (java.net.BindException e)
                {
                    // port already used ; try another one in the range
                    continue;
                }
                catch (System.Exception t)
                {
                    {
                        // Any failure other than a busy port stops the search with no socket.
                        serverSocket = null;
                        break;
                    }
                }
            }
            // initiate a connection listener
            if (serverSocket != null)
            {
                java.lang.System.@out.println("CATMonitorSocketManager listening on port " + port);

                connectionListener = new CATMonitorSocketListener(this);
                connectionListener.setName("SocketListener");
                // As a daemon thread it does not keep the process alive.
                connectionListener.setDaemon(true);
                connectionListener.start();
            }
            else
                java.lang.System.@out.println("CATMonitorSocketManager cannot listen on port range " + port + "-" + (tryport - 1));
            return (serverSocket != null);

        }
        public virtual void close()
        {
            // close connected clients
            Vector clients = (Vector)connectedClients.MemberwiseClone();
            Enumeration e = clients.elements();
            while (e.hasMoreElements())
            {
                CATMonitorSocketClient c = (CATMonitorSocketClient)e.nextElement();
                try
                {
                    // Closing the socket makes the blocked readUTF in the client's run throw,
                    // which ends that thread; join then waits for its cleanup to finish.
                    c.close();
                }
                catch (System.Exception t)
                {
                    if (debug) ThrowableWrapper.wrapThrowable(t).printStackTrace();
                }

                try
                {
                    c.join();
                }
                catch (java.lang.InterruptedException i)
                {
                    if (debug) i.printStackTrace();
                }
            }
            connectedClients = new Vector();

            // close server socket
            try
            {
                java.net.ServerSocket co = serverSocket;
                // Clearing the field before closing lets the listener thread, once accept fails,
                // see null and leave its loop.
                serverSocket = null;
                co.close();
            }
            catch (System.Exception t)
            {
                if (debug) ThrowableWrapper.wrapThrowable(t).printStackTrace();
            }

            // wait for connection listener to terminate
            try
            {
                connectionListener.join();
            }
            catch (java.lang.InterruptedException i)
            {
                if (debug) i.printStackTrace();
            }
        }

        [JavaFlags(4227077)]
        [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public virtual Object MemberwiseClone()
        {
            ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
        [JavaFlags(4227073)]
        public override string ToString() { return ObjectImpl.jloToString(this); }

        [JavaFlags(0x22)]
        [InnerAttribute]
        private class CATMonitorSocketListener : java.lang.Thread
        {
            [EditorBrowsable(EditorBrowsableState.Never)]
            [JavaFlags(0x8002)]
            private CATMonitorSocketManager manager;
            public override void run()
            {
                while (true)
                {
                    try
                    {
                        // accept blocks until a client connects; each connection gets its own
                        // thread, started at once.
                        new CATMonitorSocketClient(manager, manager.serverSocket.accept()).start();
                    }
                    catch (System.Exception t)
                    {
                        {
                            // Errors while the server socket is still set are ignored, and
                            // accepting continues.
                            if (manager.serverSocket == null)
                                break;
                        }
                    }
                }
            }
            [JavaFlags(0x2)]
            public CATMonitorSocketListener(CATMonitorSocketManager manager) { this.manager = manager; if (manager == null) ObjectImpl.getClass(manager); }
            [JavaFlags(4227077)]
            [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
            public override Object MemberwiseClone()
            {
                ObjectImpl.clone(this);
                return base.MemberwiseClone();
            }
        }

        [InnerAttribute]
        [JavaInterfaces("1;com/quavanex/v5jsystem/v5jsymonitor/CATIMonitorListener;")]
        [JavaFlags(0x22)]
        private class CATMonitorSocketClient : java.lang.Thread, CATIMonitorListener
        {
            private java.net.Socket socket;
            private DataInputStream input;
            private DataOutputStream output;
            [EditorBrowsable(EditorBrowsableState.Never)]
            [JavaFlags(0x8002)]
            private CATMonitorSocketManager manager;
            [JavaThrownExceptions("1;java/io/IOException;")]
            public CATMonitorSocketClient(CATMonitorSocketManager manager, java.net.Socket socket) { this.manager = manager; if (manager == null) ObjectImpl.getClass(manager); this.socket = socket; this.input = new DataInputStream(new BufferedInputStream(socket.getInputStream())); this.output = new DataOutputStream(new BufferedOutputStream(socket.getOutputStream())); manager.connectedClients.addElement(this); CATMonitorManager.addListener(this); }
            // reads the client's commands (one UTF string each) until the connection ends
            public override void run()
            {
                try
                {
                    // Runs until readUTF throws, either at the end of the stream or when close
                    // shuts the socket.
                    while (true)
                        CATMonitorManager.executeCommand(this, input.readUTF());
                }
                catch (System.Exception t)
                {
                    if (debug) ThrowableWrapper.wrapThrowable(t).printStackTrace();
                }
                // Detaches the client from every monitor and from the client list before closing,
                // so no trace output is sent to a dead socket.
                CATMonitorManager.removeListener(this);
                manager.connectedClients.removeElement(this);
                try { close(); } catch (System.Exception) { }
            }
            /// <summary>
            /// Synchronized because monitor threads and this client's own thread can reply at the
            /// same time; the lock keeps each length-prefixed message whole on the stream.
            /// </summary>
            [MethodImpl(MethodImplOptions.Synchronized)]
            public virtual void writeToClient(String message)
            {
                try
                {
                    output.writeUTF(message);
                    // The stream is buffered, so without flush the message could wait in memory.
                    output.flush();
                }
                catch (System.Exception t)
                {
                    if (debug) ThrowableWrapper.wrapThrowable(t).printStackTrace();
                }
            }
            [JavaThrownExceptions("1;java/io/IOException;")]
            public virtual void close()
            {
                // Closing the socket also ends the read loop in run; the streams are then dropped.
                if (this.socket != null)
                {
                    socket.close();
                    this.input = null;
                    this.output = null;
                }
            }
            [JavaFlags(4227077)]
            [JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
            public override Object MemberwiseClone()
            {
                ObjectImpl.clone(this);
                return base.MemberwiseClone();
            }
        }
    }
}
