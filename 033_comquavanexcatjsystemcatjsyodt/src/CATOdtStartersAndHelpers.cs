using com.quavanex.catjsystem.catjsymonitor;
using com.quavanex.catjsystem.catjsyenv;
using com.ms.vjsharp.lang;

// Members of the ODT starters and their helpers that their callers in this folder use
// (CATOdtStarter.main, CATOdtInitManager.initOdt, CATPureCoverage,
// CATRemoteOdtSupportProxy's request threads and constants).
namespace com.quavanex.catjsystem.catjsyodt
{
	public sealed partial class CATLocalOdtStarter
	{
		// Runs the ODT class named by args[0] in this process with the rest of the arguments,
		// after the init services named by the system property "imodt" (";"-separated), and
		// ends the process with the ODT's return code.
		private CATLocalOdtStarter(System.String[] args, java.util.Properties iEnvironment)
		{
			if (args.Length < 1)
			{
				java.lang.System.@out.println("Error: ODT class name missing. Use: CATOdtStarter <ODT class> [ODT arguments]");
				java.lang.System.exit(CATIOdt_Fields.RC_MISSING_ARG);
			}
			_envName = java.lang.System.getProperty("ODTEnvFile");
			CATMonitorManager.addExternalListener(new MonitorListener(this));
			CATSession session = new CATSession(CATEnvironment.getEnvironment(_envName));
			CATSession.setCurrentSession(session);
			CATLocalOdtSupport support = new CATLocalOdtSupport(session, iEnvironment);
			int rc;
			try
			{
				System.String initServices = support.getProperty("imodt");
				if (initServices != null)
				{
					CATOdtInitManager initManager = (CATOdtInitManager) CATServerManager.getServer(session.getEnv(), typeof(CATOdtInitManager).FullName);
					foreach (System.String name in initServices.Split(';'))
						if (name.Length > 0)
							initManager.initOdt(name, support);
				}
				CATIOdt odt = (CATIOdt) java.lang.Class.forName(args[0]).newInstance();
				System.String[] odtArgs = new System.String[args.Length - 1];
				System.Array.Copy(args, 1, odtArgs, 0, odtArgs.Length);
				rc = odt.runOdt(support, odtArgs);
			}
			catch (System.Exception e)
			{
				support.printStack("ODT " + args[0] + " failed", com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));
				rc = CATIOdt_Fields.RC_INTERNAL_ERROR;
			}
			support.stop();
			java.lang.System.exit(rc);
		}
	}

	public sealed partial class CATRemoteOdtStarter
	{
		// Runs the ODT on the application server at the URL of the system property
		// "ODTServerURL": posts the support proxy's address and environment and the arguments,
		// serves the server's print and file requests meanwhile, and ends the process with the
		// return code the server answers.
		private CATRemoteOdtStarter(System.String[] args, java.util.Properties iEnvironment)
		{
			_wasURL = java.lang.System.getProperty("ODTServerURL");
			if (_wasURL == null)
			{
				java.lang.System.@out.println("Error: env. var. 'ODTServerURL' missing. Use java parameter ODTServerURL=[ODT server URL]");
				java.lang.System.exit(CATIOdt_Fields.RC_MISSING_ARG);
			}
			CATRemoteOdtSupportProxy proxy = new CATRemoteOdtSupportProxy(iEnvironment);
			int rc;
			try
			{
				java.io.ByteArrayOutputStream body = new java.io.ByteArrayOutputStream();
				proxy.marshall(body);
				marchallArgs(args, body);
				System.Net.HttpWebRequest request = (System.Net.HttpWebRequest) System.Net.WebRequest.Create(_wasURL);
				request.Method = "POST";
				request.ContentType = "text/plain";
				byte[] bytes = (byte[]) (object) body.toByteArray();
				using (System.IO.Stream output = request.GetRequestStream())
					output.Write(bytes, 0, bytes.Length);
				using (System.Net.WebResponse response = request.GetResponse())
				using (System.IO.StreamReader reader = new System.IO.StreamReader(response.GetResponseStream()))
					rc = int.Parse(reader.ReadToEnd().Trim());
			}
			catch (System.Exception e)
			{
				java.lang.System.@out.println("Error: could not run the ODT on " + _wasURL + ": " + e.Message);
				rc = CATIOdt_Fields.RC_CONNECTION_FAILED;
			}
			proxy.stop(5000);
			java.lang.System.exit(rc);
		}
	}

	public partial class CATRemoteOdtSupportProxy
	{
		// One request of the remote support: a command line, then its data.
		// "PRINT:<type>" + text; "READFILE" + path line -> status line + file bytes;
		// "WRITEFILE" + path line + bytes -> status line; "CLOSE:" (from stop) carries nothing.
		private void processRequest(java.net.Socket iSocket)
		{
			java.io.InputStream input = null;
			java.io.OutputStream output = null;
			try
			{
				input = iSocket.getInputStream();
				output = iSocket.getOutputStream();
				System.String cmd = CATTools.readLine(input);
				if (cmd == null || cmd.StartsWith(CLOSE_CMD))
					return;
				if (cmd.StartsWith(PRINT_CMD))
					requestPrint(input, java.lang.Integer.parseInt(cmd.Substring(PRINT_CMD.Length).Trim()));
				else if (cmd.Equals(READFILE_CMD))
				{
					java.io.File file = new java.io.File(CATTools.readLine(input));
					if (!file.exists())
					{
						output.write(StringImpl.getBytes(FILE_NOT_FOUND_STATUS + "\n"));
						return;
					}
					byte[] data = System.IO.File.ReadAllBytes(file.getAbsolutePath());
					output.write(StringImpl.getBytes(OK_STATUS + "\n"));
					output.write((sbyte[]) (object) data);
				}
				else if (cmd.Equals(WRITEFILE_CMD))
				{
					java.io.File file = new java.io.File(CATTools.readLine(input));
					if (file.getParent() != null)
						new java.io.File(file.getParent()).mkdirs();
					java.io.OutputStream fileOut = new java.io.FileOutputStream(file);
					for (int c; (c = input.read()) != -1; )
						fileOut.write(c);
					fileOut.close();
					output.write(StringImpl.getBytes(OK_STATUS + "\n"));
				}
				else
					output.write(StringImpl.getBytes(ERROR_STATUS + "\n"));
				output.flush();
			}
			catch (System.Exception e)
			{
				java.lang.System.@out.println("Warning: ODT support request failed: " + e.Message);
			}
			finally
			{
				CATTools.closeSafe(iSocket);
			}
		}
	}

	public partial class CATOdtInitManager
	{
		public partial class CATOdtInitDef
		{
			// The service object, made once from the class named in the description file.
			public virtual CATIOdtInitService getInstance()
			{
				if (_instance == null)
				{
					if (_className == null)
						throw new java.lang.RuntimeException("ODT Init service [" + _name + "] has no usable description");
					_instance = (CATIOdtInitService) java.lang.Class.forName(_className).newInstance();
				}
				return _instance;
			}
		}
	}

	public partial class CATPureCoverage
	{
		// Calls the static method of the coverage tool's class: OK or KO as it answers (an int, or
		// true/false; no answer is OK), ERROR when the class or method is not there or fails.
		private static int staticCall(System.String className, System.String methodName, java.lang.Class[] types, System.Object[] values)
		{
			try
			{
				System.Object result = java.lang.Class.forName(className).getMethod(methodName, types).invoke(null, values);
				if (result is java.lang.Integer)
					return ((java.lang.Integer) result).intValue() != 0 ? OK : KO;
				if (result is java.lang.Boolean)
					return ((java.lang.Boolean) result).booleanValue() ? OK : KO;
				if (result is int || result is bool)
					return System.Convert.ToInt32(result) != 0 ? OK : KO;
				return OK;
			}
			catch (System.Exception)
			{
				return ERROR;
			}
		}
	}
}
