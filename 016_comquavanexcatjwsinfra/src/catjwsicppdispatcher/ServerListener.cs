// ==============================================================================================================
// Description		Manages the server listening socket
// ==============================================================================================================

namespace com.quavanex.catjwsinfra.catjwsicppdispatcher
{

	using global::System.Runtime.InteropServices;

	using global::java.io;
	using global::java.lang;
	using global::java.net;
	using global::java.util;

	using com.quavanex.catjsystem;

	/// <summary>
	/// Runs one background thread that opens a client socket to host:port and reads one-byte
	/// commands from it. bind starts that thread and shutdown stops it, then waits for it to end.
	/// The thread and its flags are static, so only one listener exists per process.
	/// </summary>
	public class ServerListener : global::java.lang.Runnable
	{
		private static CATTrace trace = CATTrace.getTrace(typeof(ServerListener));
	
		/// <summary>
		/// Set by bind and checked there to refuse a second listener; shutdown joins this thread.
		/// </summary>
		private static Thread _messageLoopThread = null;
		/// <summary>
		/// Keeps run's loop going; shutdown clears it while holding _parkLock.
		/// </summary>
		private static bool _alive = false;
		/// <summary>
		/// Shared by shutdown and the thread parked after a 'Q' byte, so a clear-and-notify cannot
		/// slip between that thread's check and its wait.
		/// </summary>
		private static object _parkLock = new object();

		private int _port;
		private string _host;

		private CppSoapEngine _engine;
		private CATSession _theSession;

		#region Dlls

		/// <summary>
		/// This method calls reRegisterStubFactory in ALL the Cpp Dlls attached
		/// with a non intrusive approach. It is also secured as the whole
		/// operation is wrapped with a try/catch clause.
		/// This method has to be called the first time the listening socket
		/// connects with the server, so on the first "bind" call.
		/// </summary>
		[DllImport( "CATJWSApiCppCom.dll", EntryPoint = "reRegisterStubFactory" )]
		private static extern void reRegisterStubFactory();

		#endregion Dlls


		#region Factory

		[global::com.ms.vjsharp.cor.JavaThrownExceptions(@"1;java/io/IOException;")]
		public static void bind(string host, int port, string ssoToken)
		{
			// The credential is set only for a non-empty token, before the listener thread starts.
			if (ssoToken != null && ssoToken.Length > 0)
				SSOUtilities.setAuthenticationCredential(ssoToken);

			bool traceActive = trace.isActivated();

			if (traceActive)
				trace.println("-> ServerListener.bind(" + host + ", " + port + ")");

			if (_messageLoopThread != null)
			{
				throw new IllegalStateException("A ServerListener is already running");
			}

			// The constructor runs on the calling thread, so it captures that thread's current
			// session for run to restore.
			ServerListener r = new ServerListener( host, port );
			// Set before start, otherwise run would see false and leave its loop at once.
			_alive = true;
			_messageLoopThread = new Thread(r);
			_messageLoopThread.start();

			if (traceActive)
				trace.println("<- ServerListener.bind(" + host + ", " + port + ")");
		}

		[global::com.ms.vjsharp.cor.JavaThrownExceptions(@"1;java/io/IOException;")]
		public static void shutdown()
		{
			bool traceActive = trace.isActivated();

			if (traceActive)
				trace.println("-> ServerListener.shutdown()");

			// Throws if bind never ran or shutdown already cleared the flag.
			if (!_alive)
				throw new IllegalStateException("No ServerListener running");
			lock (_parkLock)
			{
				_alive = false;
				// Wakes a thread parked on _parkLock after a 'Q' byte so it sees _alive is false.
				global::com.ms.vjsharp.lang.ObjectImpl.notify(_parkLock);
			}
			try
			{
				// If the thread is blocked in input.read rather than parked, join returns only
				// after that read returns or fails and the loop rechecks _alive.
				_messageLoopThread.join();
			}
			catch (InterruptedException x)
			{
				if (trace.isActivated())
					trace.printStackTrace(x);
			}

			if (traceActive)
				trace.println("<- ServerListener.shutdown()");
		}

		public static bool isAlive()
		{
			return _alive;
		}

		#endregion Factory
		

		#region Constructor

		[global::com.ms.vjsharp.cor.JavaThrownExceptions(@"1;java/io/IOException;")]
		private ServerListener( string host, int port )
		{
			_host = host;
			_port = port;

			// One engine per listener; it receives each newly connected socket in run.
			_engine = new CppSoapEngine();
			_theSession = CATSession.getCurrentSession();
		}

		#endregion Constructor


		#region Runnable

		public virtual void run()
		{
            // Set the session (for interop scenarii)
			CATSession.setCurrentSession(_theSession);

			bool traceIsActivated = trace.isActivated();
			if (traceIsActivated)
				trace.println("-> ServerListener.run()");

		    // Dynamic registration of dlls
		    try
		    {
				// The native call happens once per run, before the first connection; any failure,
				// such as a missing DLL, is printed and the loop still starts.
				reRegisterStubFactory();
            }
            catch (global::System.Exception t)
            {
				Throwable th = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable( t );
                th.printStackTrace();
            }
			

			Socket socket = null;
			InputStream input = null;

			// While no socket is open, each pass tries to connect. Once connected, each pass
			// handles one command byte.
			while (_alive)
			{
				if (socket == null)
				{
					try
					{
						// A failed connection is retried after a 1000 ms sleep, for as long as
						// _alive is true.
						socket = new Socket(_host, _port);

						input = socket.getInputStream();
                        
                        _engine.setSocket(socket);

						if (traceIsActivated)
							trace.println("->   bind succeded");
					}
					catch (IOException x)
					{
						if (traceIsActivated)
							trace.println("->   bind failed("+x.getMessage()+"). Retrying...");

						try
						{
							Thread.sleep(1000);
						}
						catch (InterruptedException r)
						{
							if (traceIsActivated)
								trace.printStackTrace(r);
						}
					}
				}
				else
				{
					try
					{
						// Each request is a single byte: 'R' processes one request, 'Q' parks the
						// thread until shutdown, and any other byte is ignored.
						int x = input.read();
                        if (x == 'R')
                            _engine.processRequest();
                        else if (x == 'Q')
                            lock(_parkLock)
                            {
                                // The loop rechecks _alive after each wake-up; once shutdown
                                // clears it, the thread leaves both loops and run ends.
                                while (_alive)
                                    global::com.ms.vjsharp.lang.ObjectImpl.wait(_parkLock);
                            }
                    }
                    catch (global::System.Exception t )
                    {
						// Any failure while reading or processing drops the connection, so the
						// next pass reconnects with a new socket.
						Throwable x = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable( t );
                        if (traceIsActivated)
                        {
							StringWriter sw = new StringWriter();
                            x.printStackTrace(new PrintWriter(sw));
							trace.println("->   Communication failure: " + x.getMessage());
							trace.println("->   Stack trace: " + sw.ToString());
                        }
                        try
                        {
                            // A failed close is only traced; the socket and stream are still reset
                            // below.
                            socket.close();
                        }
                        catch (IOException r)
                        {
                            if (traceIsActivated)
                            {
								trace.println("IOException caught while closing socket");
                                trace.printStackTrace(r);
                            }

                            // Fall through!
                        }
                        
						socket = null;
						input = null;
					}
				}
			}

			if (traceIsActivated)
				trace.println("<- ServerListener.run()");
		}
		#endregion Runnable

	} // of class
} // of namespace
