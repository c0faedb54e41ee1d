namespace com.quavanex.catjwsinfra.catjwsicppdispatcher {
    using System;
    using System.Collections;
    using System.Net.Sockets;
    using System.Threading;
    using com.quavanex.catjsystem.catjsymonitor;

    /// <summary>
    /// Accepts incoming sockets and hands each one to the most recently registered waiting
    /// connection.
    /// </summary>
    public class SocketManager : java.lang.Thread {
        private static CATIMonitor mon = global::com.quavanex.catjsystem.catjsymonitor.CATMonitorMgr.Get("SocketManager.WS");
        /**
         * The serverSocket used to build each connection
         */
        private java.net.ServerSocket serverSocket;

        /**
         * waiting IRemoteConnection
         */
        private java.util.Stack waitingQueue;

        /** 
         * Constructor for the SocketManager
         */
        public SocketManager() {
            waitingQueue = new java.util.Stack();
        }

        /**
         * access the bounded port for the service
         */
        public virtual int getPort() {
            return (serverSocket.getLocalPort());
        }

        /// <summary>
        /// Binds the server socket on a free port and starts accepting the servers' connections
        /// on a daemon thread; false when no port can be bound.
        /// </summary>
        public virtual bool init() {
            try {
                serverSocket = new java.net.ServerSocket(0);
            }
            catch (java.io.IOException ex) {
                if (mon.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                    mon.traceException("SocketManager.init", ex);
                }
                return (false);
            }
            setDaemon(true);
            start();
            return (true);
        }

        public virtual void addWaitingConnection(IRemoteConnection connection) {
            // Connections are inserted at index 0 while pop() takes from the end, so the earliest
            // registered connection is served first.
            waitingQueue.insertElementAt(connection, 0);
        }

        public virtual void removeWaitingConnection(IRemoteConnection connection) {
            waitingQueue.removeElement(connection);
        }

        /**
         * Infinite loop waiting for new socket connection and linking them
         * to waiting IRemoteConnection
         */
        public override void run() {
            while (true) {
                try {
                    /* Wait for a client to connect.  The method will block; 
                       when it returns the variable socket will be a Socket 
                       object connected to the client. */
                    java.net.Socket socket = serverSocket.accept();

                    if (mon.isTracing(CATIMonitor_Fields.M_kGeneralTrace)) {
                        mon.traceText("accept " + socket);
                    }

                    // If no connection is waiting, pop() throws. The accepted socket is then left
                    // unassigned, and the loop goes on.
                    IRemoteConnection connection = (IRemoteConnection)waitingQueue.pop();
                    connection.setSocket(socket);
                }
                catch (Exception ex) {
                    java.lang.Throwable exception;
                    exception = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(ex);

                    exception.printStackTrace();

                    // Only a null server socket stops the loop. Any other failure is printed, and
                    // accepting resumes.
                    if (serverSocket == null)
                        break;
                }
            }
        }
    }
}
