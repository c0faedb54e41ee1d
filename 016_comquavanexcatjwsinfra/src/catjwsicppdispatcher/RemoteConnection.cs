/*
 * Manages one socket connection to a server that a remote host starts on request. mapHost
 * authenticates with the host and must run before init. init registers with the socket manager,
 * asks the host to start the server, and then waits on this object's monitor until setSocket
 * pulses it with the accepted socket or the wait times out. beginService and endService bracket
 * each request, and a non-zero end time marks the connection free. setSSOKey listens for the
 * session's end and starts a 60-second alarm that keeps a free connection alive.
 */
using System;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsymonitor;
namespace com.quavanex.catjwsinfra.catjwsicppdispatcher
{
	public class RemoteConnection : com.quavanex.catjwsinfra.catjwsicppdispatcher.IRemoteConnection, com.quavanex.catjsystem.CATIAlarmListener, com.quavanex.catjsystem.CATISessionListener
	{
		private java.net.Socket _socket;
		private java.io.InputStream _input;
		private java.io.OutputStream _output;
		private System.String _curname;
		private int _nbRequest;
		private long _totalServiceTime;
		private long _beginServiceTime;
		private long _endServiceTime;
		private com.quavanex.catjwsinfra.catjwsicppdispatcher.RemoteHost _host;
		private System.String _clientId;
		private System.String _serverId;
		private com.quavanex.catjwsinfra.catjwsicppdispatcher.SSOKey _ssokey;
		/// <summary>
		/// Set by close or by a failed keep-alive write; once set, alarm no longer writes or
		/// reschedules.
		/// </summary>
		private bool _isDead;
		private com.quavanex.catjsystem.CATSession _session;
		/// <summary>
		/// Numbers the connection names in order of connection: RemoteConnection1,
		/// RemoteConnection2, and so on.
		/// </summary>
		private static int _connectionNumber;
		private static com.quavanex.catjsystem.catjsymonitor.CATIMonitor _monitor = global::com.quavanex.catjsystem.catjsymonitor.CATMonitorMgr.Get("RemoteConnection.WS");
		public virtual void  beginService()
		{
			_beginServiceTime = java.lang.System.currentTimeMillis();
			// Zeroing the end time makes isFree false while a request is in service.
			_endServiceTime = 0;
			if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
				_monitor.traceText("RemoteConnection.beginService " + _curname + " " + _beginServiceTime);
		}
		public virtual void  endService()
		{
			_endServiceTime = java.lang.System.currentTimeMillis();
			_nbRequest++;
			// Example: begin at 1000 ms and end at 1250 ms adds 250; after requests of 250 and 350
			// ms, getMeanServiceTime gives 300.
			_totalServiceTime += _endServiceTime - _beginServiceTime;
			if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
				_monitor.traceText("RemoteConnection.endService " + _curname + " numberOfRequest " + _nbRequest + " totalserviceTime " + _totalServiceTime);
		}
		public virtual long getMeanServiceTime()
		{
			// Returns zero if called before the first endService has completed.
			if (_nbRequest == 0)
				return 0;
			// Integer division, so the mean is truncated to whole milliseconds.
			return _totalServiceTime / _nbRequest;
		}
		public virtual System.String getName()
		{
			return _curname;
		}
		public virtual int getNumberOfTransactions()
		{
			return _nbRequest;
		}
		public virtual bool isFree()
		{
			// False before init and between beginService and endService; true after init and after
			// each endService.
			return _endServiceTime != 0;
		}

		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
		public virtual void  setSocket(java.net.Socket socket)
		{
			_socket = socket;
			if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
				_monitor.traceText("Waking up remote connection...");
			// Pulse needs the monitor, which the synchronized attribute holds; it wakes the thread
			// blocked in init.
			System.Threading.Monitor.Pulse(this);
		}
		/// <summary>
		/// Has the mapped host start a server that connects back to the socket manager (arguments:
		/// this machine, the manager's port, the SSO token) and waits at most maxTimeToWait ms for
		/// that connection; false when it does not come.
		/// </summary>
		public virtual bool init(com.quavanex.catjwsinfra.catjwsicppdispatcher.SocketManager mngr, System.String hostName, int port, System.String ssoToken, int maxTimeToWait)
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				mngr.addWaitingConnection(this);
				// The host's server is told this machine's name, the manager's port and the SSO
				// token. A null server id skips the wait.
				_serverId = _host.startServer(_clientId, new System.String[]{hostName, "" + port, ssoToken});
				if (_serverId != null && _socket == null)
					System.Threading.Monitor.Wait(this, maxTimeToWait);
				if (_socket == null)
				{
					// No socket arrived, so the manager must stop holding this connection as
					// waiting.
					mngr.removeWaitingConnection(this);
					if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
						_monitor.traceText("RemoteConnection.init: no connection from " + _host);
					return false;
				}
				_input = _socket.getInputStream();
				_output = _socket.getOutputStream();
				_curname = "RemoteConnection" + (++_connectionNumber);
				// A non-zero end time makes the new connection count as free at once.
				_endServiceTime = java.lang.System.currentTimeMillis();
				return true;
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}

		/// <summary> Closes the socket and has the host stop the server. </summary>
		public virtual void  close()
		{
			// Marked dead first, so a concurrent alarm neither writes nor reschedules.
			_isDead = true;
			try
			{
				if (_socket != null)
					_socket.close();
				// A new client is used to ask the host to stop the server; any failure here is
				// only traced.
				if (_serverId != null)
					new com.quavanex.catjwsinfra.catjwsicppdispatcher.ServerManagerClient(_host.getHostName(), _host.getHostPort(), false).stopServer(_clientId, _serverId);
			}
			catch (System.Exception e)
			{
				if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
					_monitor.traceException("RemoteConnection close", com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));
			}
		}

		public virtual java.io.InputStream getInputStream()
		{
			return _input;
		}
		public virtual java.io.OutputStream getOutputStream()
		{
			return _output;
		}
		public virtual bool mapHost(com.quavanex.catjwsinfra.catjwsicppdispatcher.RemoteHost host)
		{
			_host = host;
			// A null client id means authentication failed. init depends on both _host and
			// _clientId.
			_clientId = host.authenticate();
			return _clientId != null;
		}
		public virtual void  alarm()
		{
			System.Threading.Monitor.Enter(this);
			try
			{
				// With no socket yet, the alarm acts as a timeout and wakes the thread waiting in
				// init.
				if (_socket == null)
				{
					System.Threading.Monitor.Pulse(this);
					if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
						_monitor.traceText("RemoteConnection.init TimeOut");
				}
				else if (!_isDead)
				{
					if (isFree())
					{
						try
						{
							if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
								_monitor.traceText("RemoteConnection : renew connection");
							// The keep-alive byte is written only while no request is in service,
							// so it cannot land inside a request's data.
							_output.write(84);
							_output.flush();
						}
						catch (java.io.IOException e)
						{
							if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
								_monitor.traceException("Unexpected error", e);
							_isDead = true;
							// A failed write removes this connection from the pool under its SSO
							// key.
							com.quavanex.catjwsinfra.catjwsicppdispatcher.RemoteConnectionManager.getInstance()._pool.deleteRemoteConnection(_ssokey, this);
						}
					}
					
					// Rescheduling each time keeps the check running every 60 seconds until the
					// connection dies.
					if (!_isDead)
						CATAlarmManager.getInstance().create(60000, this);
				}
			}
			finally
			{
				System.Threading.Monitor.Exit(this);
			}
		}
		
		public virtual com.quavanex.catjwsinfra.catjwsicppdispatcher.RemoteHost getMappedHost()
		{
			return _host;
		}
		/// <summary>
		/// Called when the session ends; it removes the connection from the pool without closing
		/// the socket here.
		/// </summary>
		public virtual void  close(com.quavanex.catjsystem.CATSession iSession)
		{
			if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
				_monitor.traceText("RemoteConnection close");
			com.quavanex.catjwsinfra.catjwsicppdispatcher.RemoteConnectionManager.getInstance()._pool.deleteRemoteConnection(_ssokey, this);
		}
		public virtual void  setSSOKey(com.quavanex.catjwsinfra.catjwsicppdispatcher.SSOKey ssokey)
		{
			// Only the first key is kept, so the session listener and the alarm chain are set up
			// once.
			if (_ssokey == null)
			{
				if (_monitor.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
					_monitor.traceText("RemoteConnection setSSOKey");
				_ssokey = ssokey;
				_session = CATSession.getCurrentSession();
				_session.addSessionListener(this);
				//  START a timer to detect invalid connections
				CATAlarmManager.getInstance().create(60000, this);
			}
		}
	}
}
