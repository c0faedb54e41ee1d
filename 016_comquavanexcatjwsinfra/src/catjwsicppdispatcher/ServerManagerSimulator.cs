namespace com.quavanex.catjwsinfra.catjwsicppdispatcher
{
	using InputStreamReader = global::java.io.InputStreamReader;

	using Integer = global::java.lang.Integer;
	using Thread = global::java.lang.Thread;
	using Process = global::System.Diagnostics.Process;

	using global::java.io;
	using global::java.lang;
	using global::java.net;
	using global::java.util;

	using global::System.Diagnostics;

	public partial class ServerManagerSimulator : global::java.lang.Runnable
	{
		/// <summary>
		/// Request prefixes this simulator recognizes, given as HTTP GET lines.
		/// </summary>
		private const string BAD_FORMAT = "Bad request format";
		private const string AUTHENTICATE = "GET /Authenticate?";
		private const string STARTSERVER = "GET /StartServer?";
		private const string STOPSERVER = "GET /StopServer?";

		private int _clientId;
		private int _serverId;
		private ServerSocket _serverSocket;
		private global::System.Collections.Hashtable _processes;
		
		public ServerManagerSimulator(int port)
		{
			_processes = new global::System.Collections.Hashtable();
			global::java.lang.System.@out.println("ServerManagerSimulator()");
		
			// Throws IOException if port null or restricted
			try
			{
				// Port failures are rethrown as an unchecked exception without the cause.
				_serverSocket = new ServerSocket(port);
				global::java.lang.System.@out.println("Bound to port " + port);
			}
			catch (global::java.io.IOException ex)
			{
				global::java.lang.System.@out.println("Unable to capture port " + port);
				throw new global::java.lang.RuntimeException();
			}
			
			// a thread to create connections with clients while not blocking main thread
			Thread t = new Thread(this);
			// The accept thread is a daemon so it does not keep the process alive.
			t.setDaemon(true);
			t.start();
			Thread.yield();
		}
		
		/// <param name='args'>
		/// user (mandatory)
		/// pwd  (mandatory)
		/// code (optional)
		/// </param>
		public virtual string handleAuthenticate(Hashtable args)
		{
			string uid = (string) args.get("user");
			if (uid == null)
				throw new global::java.lang.IllegalArgumentException("unspecified user");

			string pwd = (string) args.get("pwd");
			// The same message is used for a missing user and a missing password.
			if (pwd == null)
				throw new global::java.lang.IllegalArgumentException("unspecified user");

			// The optional code is only echoed in the log, prefixed with a comma.
			string code = (!args.containsKey("code"))?"":"," + args.get("code");

			// accordingly to http://www.javaworld.com/community/?q=node/3556/848
			// we need  to get the lock before using "this" as a lock object
			string outstr;
			// The counter increment and read happen together so each client gets a unique id.
			lock(this)
			{
				_clientId++;
				// Ids are padded to five digits, for example 42 becomes "00042"; at 100000 or more
				// they simply grow longer.
				outstr = "clientId=" + padWithZeros(global::java.lang.Integer.toString(_clientId),5);
			}

			global::java.lang.System.@out.println("handleAuthenticate("+uid+", ***"+code+") --> "+outstr);

			return outstr;
		}

		/// <param name='args'>
		/// clientId (mandatory)
		/// </param>
		public virtual string handleStopServer(Hashtable args)
		{
			StringBuffer buf = new StringBuffer();
			buf.append("handleStopServer(");
			global::java.util.Enumeration e = args.keys();
			while (e.hasMoreElements())
			{
				string name = (string) e.nextElement();
				string value = (string) args.get(name);
				buf.append(' ');
				buf.append(name);
				buf.append("=");
				buf.append(value);
			}
			buf.append(") --> ");
			global::java.lang.System.@out.println(buf);

			string clientId = (string) args.get("clientId");
			if (clientId == null)
				throw new global::java.lang.IllegalArgumentException("unspecified clientId");

	        // Processes are looked up by client id; an unknown id is logged and the call still
	        // returns an empty string.
	        Process process = (Process) _processes[clientId];
			if (process == null)
				global::java.lang.System.@out.println(clientId + " process not registered");
			else
			{
	            try
				{
					// Kill failures, for example when the process has already exited, are ignored.
					process.Kill();
					global::java.lang.System.@out.println(clientId + " process terminated");
				}
				catch (global::System.Exception)
				{
				}
			}

			return "";
		}
		
		// the information is received into an appropriately formed array of pairs keyword=value
		// note: there is no encoding done on either name or value: we expect 
		// that naming conventions will be used to exclude problematic /\/$? from names and values
		private static Hashtable _toKeyValuePairs(string args)
		{
			Hashtable resultTable = new global::java.util.Hashtable();
			StringTokenizer toks = new global::java.util.StringTokenizer(args, "&");
			while (toks.hasMoreTokens())
			{
				string pair = toks.nextToken();
				// Only the first '=' separates name from value, so "a=b=c" gives name a and value
				// "b=c"; a pair without '=' rejects the whole request.
				int eq = pair.IndexOf("=");
				if (eq == -1)
					throw new global::java.lang.IllegalArgumentException(BAD_FORMAT);
				string name = pair.Substring(0, eq);
				string value = pair.Substring(eq + 1);
				resultTable.put(name, value);
			}
			return (resultTable);
		}

		private string padWithZeros(string input, int length)
		{
			int d = length - input.Length;
			if (d > 0)
			{
				char[] padding = new char[d];
				for (int i = 0; i < padding.Length; i++)
					padding[i] = '0';
				return new string(padding) + input;
			}
			else
				return input;
		}

		public virtual void terminate()
		{
			// Kill errors are ignored so that every registered process still gets its kill
			// attempt.
			global::System.Collections.IEnumerator e = _processes.Keys.GetEnumerator();
			while (e.MoveNext())
			{
				try
				{
					((Process) _processes[e.Current]).Kill();
				}
				catch (global::System.Exception e2)
				{
				}
			}
			try
			{
				_serverSocket.close();
			}
			catch (global::java.io.IOException ex)
			{
			}
		}
				
		private class Launch : global::java.lang.Runnable
		{
			private string filename;
			private string args;
			private string id;
			private global::System.Collections.Hashtable proctable;
		
			public Launch(string filename, string args, string id, global::System.Collections.Hashtable proctable)
			{
				this.filename 	= filename;
				this.args 		= args;
				this.id 		= id;
				this.proctable 	= proctable;
			}

			public virtual void run()
			{
	            try
				{
					Process process = new Process();
					// Start a process

					// SS2005x needs more argumetws for redirecting standard in/out
					process.StartInfo.UseShellExecute = false;
					process.StartInfo.CreateNoWindow = true;
					process.StartInfo.RedirectStandardError = true;
					process.StartInfo.RedirectStandardOutput = true;
					
					process.StartInfo.FileName = filename;
					process.StartInfo.Arguments = args;
					// Note: "Arguments" does not have to start with a name of a file			
					// in windows even the 1st string in args is the file path to be executed.
					// for unix or OS dependant features, such as "-t" arg for OS X Leopard is needed to open a Terminal window.
					process.Start();
		
					// Both streams are drained on separate daemon threads so a full pipe cannot
					// block the child.
					ServerManagerSimulator.Echo outputEcho = new ServerManagerSimulator.Echo("SRVOUT >>> ", process.StandardOutput);
					global::java.lang.Thread outputThread = new global::java.lang.Thread(outputEcho);
					outputThread.setDaemon(true);
					outputThread.setName(id + "output");
					outputThread.start();
					
					ServerManagerSimulator.Echo errorEcho = new ServerManagerSimulator.Echo("SRVERR >>> ", process.StandardError);

					global::java.lang.Thread errorThread = new global::java.lang.Thread(errorEcho);
					errorThread.setDaemon(true);
					errorThread.setName(id + "output");
					errorThread.start();				
					
					// The process is registered only after it starts, and Add throws on a
					// duplicate id, which then goes to the catch below.
					proctable.Add(id, process);
					// This thread blocks until the child exits, but the entry stays in the table
					// afterwards.
					process.WaitForExit();
				}
				catch (global::System.Exception ex)
				{
					global::java.lang.System.@out.println(ex.ToString());
				}
			} // of run
		} // of Launch

		private class Echo : global::java.lang.Runnable
		{
			private global::System.IO.StreamReader @in;
			private string header;
		
			public Echo(string header, global::System.IO.StreamReader @in)
			{
				this.header = header;
				this.@in = @in;
			}

			public virtual void run()
			{
	            try
				{
		            string outstr=null;
					// Reads until the stream ends, which happens when the child closes its output.
					while ((outstr = @in.ReadLine()) != null)
					{
					    global::java.lang.System.@out.println(header + outstr);
						global::java.lang.System.@out.flush();
					}
				}
				catch (global::System.Exception ex)
				{
					global::java.lang.System.@out.println(ex.ToString());
				}
			} // of run
		} // of Echo
	} // of class
} // of namespace
