using System;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
namespace com.quavanex.catjwsinfra.catjwsicppdispatcher
{
	public abstract class Environment
	{
		public const System.String CATJWS_TRACE_FILE = "CATJWS_TRACE_FILE";
		public const System.String CATJWS_TRACE_LIST = "CATJWS_TRACE_LIST";
		public const System.String TRACENAME = "CATJWSCPP";
		private static bool _initialized;
		private static com.quavanex.catjsystem.CATSession _session;
		private static com.quavanex.catjsystem.catjsyenv.CATEnvironment _env;
		private static com.quavanex.catjsystem.CATTrace _trace = global::com.quavanex.catjsystem.CATTrace.getTrace(typeof(Environment));
		
		/// <summary> Method to setup the environment.</summary>
		public static void  setup()
		{
			CppEnvironment.getInstance().setup();
		}
		
		/// <summary>
		/// The input is a series of length-prefixed tokens, "&lt;digits&gt;;&lt;text&gt;", read
		/// alternately as key and value. Example: "3;abc2;xy" gives abc=xy. A zero length adds an
		/// empty token, and any other character, a short read or an odd token count throws
		/// IllegalArgumentException.
		/// </summary>
		public static java.util.Hashtable convertToMap(System.String encodedVariables)
		{
			java.util.Hashtable map = new java.util.Hashtable();
			
			java.io.StringReader reader = new java.io.StringReader(encodedVariables);
			
			try
			{
				java.util.Vector tokens = new java.util.Vector();
				
				java.lang.StringBuffer lengthDigits = new java.lang.StringBuffer();
				
				while (true)
				{
					
					int c = reader.read();
					if (c == (- 1))
					{
						break;
					}
					
					if (java.lang.Character.isDigit((char) (c)))
						lengthDigits.append((char) (c));
					else if (c == ';')
					{
						
						int length = java.lang.Integer.parseInt(lengthDigits.ToString());
						
						lengthDigits = new java.lang.StringBuffer();
						
						// A zero-length token is stored as an empty string, which keeps the
						// key/value pairing of the tokens after it.
						if (length > 0)
						{
							char[] chars = new char[length];
							
							if (reader.read(chars, 0, length) != length)
								throw new java.lang.IllegalArgumentException("Invalid environment");
							
							tokens.addElement(new System.String(chars));
							
						}
						else
							tokens.addElement("");
					}
					else
						throw new java.lang.IllegalArgumentException("Invalid environment");
				}
				
				
				if (tokens.size() % 2 == 1)
					throw new java.lang.IllegalArgumentException("Invalid environment");
				
				int size = tokens.size();
				for (int i = 0; i < size; i += 2)
				{
					
					System.String key = (System.String) (tokens.elementAt(i));
					System.String value = (System.String) (tokens.elementAt(i + 1));
					
					map.put(key, value);
					
				}
			}
			catch (java.io.IOException)
			{
				throw new java.lang.IllegalArgumentException("Invalid environment");
			}
			
			return map;
			
		}
		
		/// <summary>
		/// Takes the variables the C++ host passes (name -> value, see convertToMap) as the
		/// environment of the services, and activates the traces named in CATJWS_TRACE_LIST
		/// (separated by ',' or ';'). Only the first call counts.
		/// </summary>
		public static void  setup(java.util.Hashtable variables)
		{
			lock (typeof(Environment))
			{
				if (_initialized)
					return;
				_env = com.quavanex.catjsystem.catjsyenv.CATEnvironment.getEnvironment(TRACENAME);
				java.util.Enumeration keys = variables.keys();
				while (keys.hasMoreElements())
				{
					System.String key = (System.String) keys.nextElement();
					_env.setValue(key, (System.String) variables.get(key));
				}
				com.quavanex.catjwsinfra.CATServiceUtilities.getInstance().setCurrentEnvironment(_env);
				System.String traces = (System.String) variables.get(CATJWS_TRACE_LIST);
				java.util.StringTokenizer names = new java.util.StringTokenizer(traces == null ? "" : traces, ",;");
				while (names.hasMoreTokens())
					com.quavanex.catjsystem.CATTrace.getTrace(names.nextToken().Trim()).activate(true);
				if (_trace.isActivated())
					_trace.println("Environment.setup " + variables);
				_initialized = true;
			}
		}

		/// <summary> Private constructor to avoid instantiation</summary>
		private Environment()
		{
		}
	}
}
