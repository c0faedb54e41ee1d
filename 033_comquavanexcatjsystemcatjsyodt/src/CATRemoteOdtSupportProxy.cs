/*
 * Opens a server socket on the first free port in a static range and hands clients, through
 * marshall, the host, port and environment they need to connect back. A manager thread accepts
 * connections and starts one processor thread per socket. Each processor registers itself in
 * _threads, calls processRequest, then deregisters. stop clears _serverSocket, sends CLOSE_CMD to
 * its own port and closes the listener, which ends the accept loop, then joins each registered
 * thread. Print requests go to the console under a lock on java.lang.System.out.
 */
namespace com.quavanex.catjsystem.catjsyodt
{
	using System;
	using com.ms.vjsharp.lang;
	using com.ms.vjsharp.cor;

	/// <summary>  RemoteOdtSupport contrat: application --> Odt
	/// odt gives to application a proxy to call back Odt.
	/// </summary>
	public partial class CATRemoteOdtSupportProxy
	{
		/// <summary>
		/// Key names on the first two lines that marshall writes.
		/// </summary>
		public const System.String HOST_PARAM = "ProxyHost";
		public const System.String PORT_PARAM = "ProxyPort";
		/// <summary>
		/// Sent by stop to its own listener so that a blocked accept returns.
		/// </summary>
		public const System.String CLOSE_CMD = "CLOSE:";
		public const System.String PRINT_CMD = "PRINT:";
		public const System.String READFILE_CMD = "READFILE";
		public const System.String WRITEFILE_CMD = "WRITEFILE";
		public const System.String REDIRECT_CMD = "REDIRECT";
		/// <summary>
		/// Line that ends the framed part of a stack print request; whatever follows it in the
		/// stream is printed after it with a lighter frame.
		/// </summary>
		public const System.String STACK_TAG = "_STACK_";
		/// <summary>
		/// These select the branch in requestPrint; any other value prints nothing.
		/// </summary>
		public const int TRACE_TYPE = 0;
		public const int TITLE_TYPE = 1;
		public const int STACK_TYPE = 2;
		public const System.String OK_STATUS = "OK";
		public const System.String FILE_NOT_FOUND_STATUS = "NOTFOUND";
		public const System.String ERROR_STATUS = "ERROR";
		/// <summary>
		/// Read from the ADL_ODT_IN and ADL_ODT_OUT system properties; a missing one only prints an
		/// error, and construction continues.
		/// </summary>
		private System.String adlIn;
		private System.String adlOut;
		[JavaFlags(4)]
		public java.net.ServerSocket _serverSocket = null;
		/// <summary>
		/// Inclusive bounds of the ports the constructor tries in ascending order.
		/// </summary>
		private static int _startPort;
		private static int _endPort;
		private int _port = 0;
		/// <summary>
		/// Processor threads that are currently handling a request; stop joins these.
		/// </summary>
		private java.util.Vector _threads;
		private java.util.Properties _env;
		
		[JavaThrownExceptions("1;java/lang/RuntimeException;")]
		public CATRemoteOdtSupportProxy(java.util.Properties iEnvironment)
		{
			this._env = iEnvironment;
			adlIn = java.lang.System.getProperty("ADL_ODT_IN");
			if (adlIn == null)
				java.lang.System.@out.println("Error: env. var. 'ADL_ODT_IN' missing. Use java parameter ADL_ODT_IN=[input Adele directory]");
			adlOut = java.lang.System.getProperty("ADL_ODT_OUT");
			if (adlOut == null)
				java.lang.System.@out.println("Error: env. var. 'ADL_ODT_OUT' missing. Use java parameter ADL_ODT_OUT=[output Adele directory]");
			
			// A BindException moves on to the next port, and any other failure aborts with a
			// RuntimeException. If every port is taken, the loop ends with _serverSocket still
			// null, which the check below turns into an exception.
			for (_port = _startPort; _port <= _endPort; _port++)
			{
				try
				{
					_serverSocket = new java.net.ServerSocket(_port);
				}
				catch (java.net.BindException bindEx)
				{
					java.lang.System.@out.println("bind exception");
					bindEx.printStackTrace();
					continue;
				}
				catch (System.Exception ioe)
				{
					java.lang.Throwable ioe2 = ThrowableWrapper.wrapThrowable(ioe);
					java.lang.System.@out.println("Error while creating a ServerSocket:");
					ioe2.printStackTrace();
					throw new java.lang.RuntimeException("Error while creating a ServerSocket");
				}
				
				// _port is reassigned so that getPort reports the port that was actually bound.
				_port = _serverSocket.getLocalPort(); // the port given by the system when the range is 0-0
				break;
			}
			
			if (_serverSocket == null)
			{
				java.lang.System.@out.println("Error: could not create a ServerSocket in ports range [" + _startPort + "-" + _endPort + "].");
				throw new java.lang.RuntimeException("Could not create a ServerSocket in ports range [" + _startPort + "-" + _endPort + "].");
			}
			
			// Created before the manager thread starts, so processors can register themselves.
			_threads = new java.util.Vector();
			
			new OdtSupportSocketManager(this).start();
		}
		
		/// <summary>  Stops the Socket listener and the threads.</summary>
		/// <param name="iTimeout">time in ms to wait for a thread</param>
		public virtual void  stop(long iTimeout)
		{
			try
			{
				// Nulled before the listener is closed, so the manager reads its failed accept as
				// shutdown and not as a passing error.
				java.net.ServerSocket ss = _serverSocket;
				_serverSocket = null;
				// Connecting and sending CLOSE_CMD wakes the blocked accept; that connection is
				// then handed to a processor like any other.
				java.net.Socket s = new java.net.Socket("localhost", _port);
				s.getOutputStream().write(StringImpl.getBytes(CLOSE_CMD));
				s.getOutputStream().flush();
				s.close();
				ss.close();
			}
			catch (java.io.IOException e)
			{
				java.lang.System.@out.println("Warning: could not stop ServerSocket.");
			}
			// Each thread gets up to iTimeout ms, so the total wait can reach count times
			// iTimeout; for example, 3 threads at 1000 ms wait up to 3 s.
			java.util.Vector v = (java.util.Vector) (_threads.MemberwiseClone());
			for (int i = 0; i < v.size(); i++)
			{
				java.lang.Thread thread = (java.lang.Thread) v.elementAt(i);
				try
				{
					thread.join(iTimeout);
					if (thread.isAlive())
						java.lang.System.@out.println("Warning: a socket is still open.");
				}
				catch (java.lang.InterruptedException ie)
				{
					java.lang.System.@out.println("Warning: InterruptedException while waiting for thread.");
					ie.printStackTrace();
				}
			}
		}
		
		/// <summary>  Adds the thread to the thread vector list</summary>	
		public virtual void  startThread(java.lang.Thread iThread)
		{
			_threads.addElement(iThread);
		}
		
		/// <summary>  Removes the thread from the thread vector list</summary>	
		public virtual void  stopThread(java.lang.Thread iThread)
		{
			_threads.removeElement(iThread);
		}
		
		/// <summary>  Serializes the environment in an output stream.</summary>
		/// <param name="iOutput">output stream
		/// </param>
		/// <throws>  IOException If there is an error writing </throws>
		[JavaThrownExceptions("1;java/io/IOException;")]
		public virtual void  marshall(java.io.OutputStream iOutput)
		{
			// Output is line based: ProxyHost=host, ProxyPort=port, the number of environment
			// entries, that many key=value lines, then every system property as key=value with no
			// count before it. For example, env {A=1} on port 5000 gives ProxyHost=h,
			// ProxyPort=5000, 1, A=1, then the properties.
			iOutput.write(StringImpl.getBytes(HOST_PARAM));
			iOutput.write('=');
			iOutput.write(StringImpl.getBytes(getHost()));
			iOutput.write('\n');
			
			iOutput.write(StringImpl.getBytes(PORT_PARAM));
			iOutput.write('=');
			iOutput.write(StringImpl.getBytes(getPort().ToString()));
			iOutput.write('\n');
			
			iOutput.write(StringImpl.getBytes(this._env.size().ToString()));
			iOutput.write('\n');
			java.util.Enumeration e = this._env.keys();
			while (e.hasMoreElements())
			{
				// A key that is not a string makes this cast throw.
				System.String key = (System.String) e.nextElement();
				System.String value = this._env.getProperty(key);
				// A null value is written as empty, so each counted entry still yields a key=
				// line.
				if (value == null)
					value = "";
				iOutput.write(StringImpl.getBytes(key));
				iOutput.write('=');
				iOutput.write(StringImpl.getBytes(value));
				iOutput.write('\n');
			}
			java.util.Enumeration propEnum = java.lang.System.getProperties().keys();
			while (propEnum.hasMoreElements())
			{
				System.String propName = (System.String) propEnum.nextElement();
				System.String propValue = java.lang.System.getProperty(propName);
				if (propValue != null)
				{
					iOutput.write(StringImpl.getBytes(propName));
					iOutput.write('=');
					iOutput.write(StringImpl.getBytes(propValue));
					iOutput.write('\n');
				}
			}
		}
		
		/// <summary>  Gets the host name of the proxy</summary>
		public virtual System.String getHost()
		{
			// Returned when the local host name cannot be resolved.
			System.String s = "localhost";
			try
			{
				s = java.net.InetAddress.getLocalHost().getHostName();
			}
			catch (java.net.UnknownHostException e)
			{
				java.lang.System.@out.println("Warning: could not resolve local hostname.");
			}
			return s;
		}
		
		/// <summary>  Gets the port on which Odt is listening for requests
		/// </summary>
		public virtual int getPort()
		{
			return _port;
		}
		
		[JavaThrownExceptions("1;java/io/IOException;")]
		private void  requestPrint(java.io.InputStream iInput, int iType)
		{
			// Locking the console stops concurrent request threads from interleaving their output.
			lock (java.lang.System.@out)
			{
				switch (iType)
				{
					
					case TRACE_TYPE: 
						// The whole remaining stream is printed as one message.
						CATTools.printLine(CATTools.readAll(iInput));
						break;
					
					case TITLE_TYPE: 
						java.lang.System.@out.println("");
						CATTools.printFramed(CATTools.readAll(iInput), true, true);
						break;
					
					case STACK_TYPE: 
						System.String line;
						java.lang.System.@out.println("");
						// The first line starts the stack message, and following lines are
						// appended until STACK_TAG or the end of the stream. That block gets a
						// full frame, and the text after the tag is printed with no top or right
						// border.
						System.Text.StringBuilder sb = new System.Text.StringBuilder(CATTools.readLine(iInput));
						while ((line = CATTools.readLine(iInput)) != null && !line.Equals(STACK_TAG))
							sb.Append('\n').Append(line);
						CATTools.printFramed(sb.ToString(), true, true);
						CATTools.printFramed(CATTools.readAll(iInput), false, false);
						break;
					}
			}
		}

		private class OdtSupportSocketManager : java.lang.Thread
		{
			private CATRemoteOdtSupportProxy enclosingInstance;
			
			public override void  run()
			{
				while (true)
				{
					try
					{
						// Each accepted socket gets its own thread, so one slow request does not
						// hold up the others.
						new OdtRequestProcessor(enclosingInstance, enclosingInstance._serverSocket.accept()).start();
					}
					catch (System.Exception)
					{
						// Errors are swallowed and accepting resumes, unless stop has cleared the
						// socket.
						if (enclosingInstance._serverSocket == null)
							break;
					}
				}
			}
			
			public OdtSupportSocketManager(CATRemoteOdtSupportProxy enclosingInstance)
			{
				this.enclosingInstance = enclosingInstance;
			}
		}

		private class OdtRequestProcessor : java.lang.Thread
		{
			private java.net.Socket _socket;
			private CATRemoteOdtSupportProxy enclosingInstance;
			
			public OdtRequestProcessor(CATRemoteOdtSupportProxy enclosingInstance, java.net.Socket iSocket)
			{
				this.enclosingInstance = enclosingInstance;
				_socket = iSocket;
			}
			
			public override void  run()
			{
				// The thread is registered only while processRequest runs, so stop joins just the
				// threads still handling a request.
				enclosingInstance.startThread(this);
				enclosingInstance.processRequest(_socket);
				enclosingInstance.stopThread(this);
			}
		}
	}
}
