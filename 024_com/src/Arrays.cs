/*
 * Provides shared helpers for a service layer: element-wise array equality and text dumps of
 * arrays and calendars, numeric error codes, and a service exception that carries a code, message,
 * argument list and optional cause. It also holds a service manager chosen by whether a server
 * session is active, a process-wide environment holder, a session token with its holder, and an
 * XML element that resolves namespace prefixes through its ancestors. CATServiceException reports
 * codes from CATErrorConstants, and its formatMessage fills /pN placeholders from an argument
 * array. XmlElement builds its prefix table only in endAttributes, so namespace lookups see an
 * element's declarations after that call. Most classes route ToString through
 * ObjectImpl.jloToString and fall back to the runtime text when that yields null.
 */
using com.ms.vjsharp.@lang;
using java.lang;
using java.io;
using java.util;
using java.text;
using System.Runtime.InteropServices;
namespace com
{
	namespace quavanex
	{
		namespace catjwsinfra
		{
			/// <summary>
			/// Static equality checks, one per element type. Each returns true for the same
			/// reference, which includes both being null. It returns false when exactly one is null
			/// or the lengths differ, and otherwise compares position by position, stopping at the
			/// first difference.
			/// </summary>
			public class Arrays
			{
				public static bool equals(long[] a, long[] a2)
				{
					if (a == a2)
						return true;
					if (a == null || a2 == null)
						return false;
					int length = a.Length;
					if (a2.Length != length)
						return false;

					for (int i = 0; i < length; i++)
						if (a[i] != a2[i])
							return false;


					return true;
				}

				public static bool equals(int[] a, int[] a2)
				{
					if (a == a2)
						return true;
					if (a == null || a2 == null)
						return false;
					int length = a.Length;
					if (a2.Length != length)
						return false;

					for (int i = 0; i < length; i++)
						if (a[i] != a2[i])
							return false;


					return true;
				}

				public static bool equals(short[] a, short[] a2)
				{
					if (a == a2)
						return true;
					if (a == null || a2 == null)
						return false;
					int length = a.Length;
					if (a2.Length != length)
						return false;

					for (int i = 0; i < length; i++)
						if (a[i] != a2[i])
							return false;


					return true;
				}

				public static bool equals(char[] a, char[] a2)
				{
					if (a == a2)
						return true;
					if (a == null || a2 == null)
						return false;
					int length = a.Length;
					if (a2.Length != length)
						return false;

					for (int i = 0; i < length; i++)
						if (a[i] != a2[i])
							return false;


					return true;
				}

				public static bool equals(sbyte[] a, sbyte[] a2)
				{
					if (a == a2)
						return true;
					if (a == null || a2 == null)
						return false;
					int length = a.Length;
					if (a2.Length != length)
						return false;

					for (int i = 0; i < length; i++)
						if (a[i] != a2[i])
							return false;


					return true;
				}

				public static bool equals(bool[] a, bool[] a2)
				{
					if (a == a2)
						return true;
					if (a == null || a2 == null)
						return false;
					int length = a.Length;
					if (a2.Length != length)
						return false;

					for (int i = 0; i < length; i++)
						if (a[i] != a2[i])
							return false;


					return true;
				}

				public static bool equals(double[] a, double[] a2)
				{
					if (a == a2)
						return true;
					if (a == null || a2 == null)
						return false;
					int length = a.Length;
					if (a2.Length != length)
						return false;

					// Compares bit patterns rather than values with ==, so two NaN entries count
					// as equal while 0.0 and -0.0 count as different.
					for (int i = 0; i < length; i++)
						if (Double.doubleToLongBits(a[i]) != Double.doubleToLongBits(a2[i]))
							return false;


					return true;
				}

				public static bool equals(float[] a, float[] a2)
				{
					if (a == a2)
						return true;
					if (a == null || a2 == null)
						return false;
					int length = a.Length;
					if (a2.Length != length)
						return false;

					// Same bit-pattern rule as the double overload: NaN matches NaN, and 0.0f
					// differs from -0.0f.
					for (int i = 0; i < length; i++)
						if (Float.floatToIntBits(a[i]) != Float.floatToIntBits(a2[i]))
							return false;


					return true;
				}

				public static bool equals(object[] a, object[] a2)
				{
					if (a == a2)
						return true;
					if (a == null || a2 == null)
						return false;
					int length = a.Length;
					if (a2.Length != length)
						return false;

					for (int i = 0; i < length; i++)
					{
						object o1 = a[i];
						object o2 = a2[i];
						// A null entry matches only null; otherwise the element from the first
						// array decides through its own Equals.
						if (!(o1 == null ? o2 == null : o1.Equals(o2)))
							return false;

					}

					return true;
				}

				/// <summary>
				/// Calls ObjectImpl.clone on this object and then returns the runtime's shallow
				/// copy; the other classes here repeat the same pair of calls.
				/// </summary>
				public virtual object MemberwiseClone()
				{
					ObjectImpl.clone(this);
					return base.MemberwiseClone();
				}

				/// <summary>
				/// Prefers the text from ObjectImpl.jloToString and uses the runtime's default
				/// ToString only when that text is null.
				/// </summary>
				public override string ToString()
				{
					string str = ObjectImpl.jloToString(this);
					if (str != null)
						return str;
					return base.ToString();
				}
			}
		}
	}
}

namespace com.quavanex.catjwsinfra
{
	/// <summary>
	/// Values fall in bands of hundreds (0, 100–107, 200–206, 300–306, 400–403, 500–504, 600–604),
	/// whose names cover service dispatch, users and roles, entities and packages, visibility,
	/// graphs and actions.
	/// </summary>
	public class CATErrorConstants
	{
		/// <summary>
		/// Code that the parameterless CATServiceException constructor passes on.
		/// </summary>
		public const int UNKNOWN = 0;

		public const int INTERNAL = 100;

		public const int SERVICE_UNKNOWN = 101;

		public const int ERROR_IN_SERVICE_PARAM = 102;

		public const int UNEXPECTED_TYPE = 103;

		public const int SERVICE_METHOD_UNKNOWN = 104;

		/// <summary>
		/// Code that CATServiceException assigns when it wraps a Throwable.
		/// </summary>
		public const int INTERNAL_EXCEPTION = 105;

		public const int NO_SERVICE_IMPL = 106;

		public const int CANT_INSTANCIATE_SERVICE_IMPL = 107;

		public const int USER_UNKNOWN = 200;

		public const int USER_NOT_LOGGED = 201;

		public const int SESSION_TIMEOUT = 202;

		public const int ROLE_UNKNOWN = 203;

		public const int ACCESS_NOT_AUTHORIZED = 204;

		public const int USER_HAS_NO_ROLES = 205;

		public const int NOT_USER_ROLE = 206;

		public const int ENTITY_NAME_UNKNOWN = 300;

		public const int ENTITY_UUID_UNKNOWN = 301;

		public const int UUID_DOESNT_REFERENCE_ENTITY = 302;

		public const int WRONG_LINK_FORMAT = 303;

		public const int PACKAGE_NAME_UNKNOWN = 304;

		public const int PACKAGE_FILENAME_UNKNOWN = 305;

		public const int ABSTRACT_ENTITY = 306;

		public const int NO_VISIBLE_MODELER = 400;

		public const int ENTITY_NOT_VISIBLE = 401;

		public const int NO_ENTITY_SPECIFIED = 402;

		public const int ENTITY_NOT_ACCESSIBLE = 403;

		public const int NO_GRAPH_DEFINED = 500;

		public const int ERROR_GRAPH_TRANSITION = 501;

		public const int ERROR_GRAPH_STATUS = 502;

		public const int GRAPH_NAME_UNKNOWN = 503;

		public const int GRAPH_ID_UNKNOWN = 504;

		public const int NO_ACTION_ENTITY_DEFINED = 600;

		public const int NO_ACTION_TYPE_DEFINED = 601;

		public const int ACTION_DOMAIN_UNDEFINED = 602;

		public const int ACTION_ID_ALREADY_EXIST = 603;

		public const int ACTION_CREATION_FAILED = 604;

		public virtual object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}

		public override string ToString()
		{
			string str = ObjectImpl.jloToString(this);
			if (str != null)
				return str;
			return base.ToString();
		}
	}

}

namespace com.quavanex.catjwsinfra
{
	using CATIMonitor = com.quavanex.catjsystem.catjsymonitor.CATIMonitor;
	[System.Serializable]
	public partial class CATServiceException : Exception, ICATServiceException
	{
		/// <summary>
		/// Wrapped throwable, set by the Throwable constructor; getCause, ToString and the
		/// printStackTrace overloads read it.
		/// </summary>
		private Throwable _cause;
		private int _errorCode;
		private string _errorMessage;

		private string[] _errorArgs = null;

		private static CATIMonitor _monitor = com.quavanex.catjsystem.catjsymonitor.CATMonitorMgr.Get("CATServiceException.WS");

		/// <summary>
		/// Chains to the three-argument constructor with code 0, no arguments and the catalog name
		/// CATJWSInfra; the shorter overloads do the same, filling in their own code, arguments or
		/// catalog.
		/// </summary>
		public CATServiceException() : this(0, (string[])null, "CATJWSInfra")
		{
		}

		public CATServiceException(int iCode) : this(iCode, (string[])null, "CATJWSInfra")
		{
		}

		public CATServiceException(int iCode, string iCatalogName) : this(iCode, (string[])null, iCatalogName)
		{
		}

		public CATServiceException(int iCode, string[] iArgs) : this(iCode, iArgs, "CATJWSInfra")
		{
		}

		public CATServiceException(int iCode, string[] iArgs, string iCatalogName)
		{
			// Every catalog-based overload ends here, so generateError receives each code,
			// argument array and catalog name.
			this.generateError(iCode, iArgs, iCatalogName);
		}

		public CATServiceException(Throwable t)
		{
			// Wrapping records code 105 and makes the cause's full printed stack trace this
			// exception's message.
			_errorCode = CATErrorConstants.INTERNAL_EXCEPTION;
			_cause = t;
			_errorMessage = toString(t);
		}

		/// <summary>
		/// Stores the code, message and arguments exactly as given, with no catalog lookup and no
		/// placeholder substitution.
		/// </summary>
		public CATServiceException(int code, string message, string[] args)
		{
			_errorCode = code;
			_errorMessage = message;
			_errorArgs = args;
		}

		public virtual int getErrorCode()
		{
			return _errorCode;
		}

		public virtual void setErrorCode(int iCode)
		{
			_errorCode = iCode;
		}

		public override string getMessage()
		{
			return _errorMessage;
		}

		public virtual void setMessage(string iMessage)
		{
			_errorMessage = iMessage;
		}

		public virtual string[] getErrorArguments()
		{
			return _errorArgs;
		}

		public virtual void setErrorArguments(string[] iArgs)
		{
			_errorArgs = iArgs;
		}

		/// <summary>
		/// Replaces each /pN with args[N-1], running one full pass over the message per argument.
		/// Example: "Entity /p1 not in /p2" with {"A","B"} becomes "Entity A not in /p2" after the
		/// first pass and "Entity A not in B" after the second. A null args returns the message
		/// unchanged.
		/// </summary>
		public static string formatMessage(string message, string[] args)
		{
			if (args != null)
			{

				for (int i = 0, l = args.Length;i < l;i++)
				{

					string pattern = "/p" + (1 + i);
					StringBuffer finalString = new StringBuffer();
					int idx = 0;
					while (true)
					{

						// Searches from idx, which moves past each replaced placeholder, so the
						// text just inserted is not searched again in this pass.
						int newIdx = StringImpl.indexOf(message, pattern, idx);
						if (newIdx == -1)
						{

							// No further match: copy the tail after the last placeholder and end
							// this argument's pass.
							finalString.append(StringImpl.substring(message, idx));
							break;
						}
						else
						{

							finalString.append(StringImpl.substring(message, idx, newIdx));
							finalString.append(args[i]);
							idx = newIdx + StringImpl.length(pattern);
						}
					}
					// The rebuilt text becomes the input for the next argument's pass.
					message = finalString.ToString();
				}
			}
			return (message);
		}

		/// <summary>
		/// When a cause is present, appends the cause's own text after a "cause:" line.
		/// </summary>
		public override string ToString()
		{
			if (_cause != null)
			{

				return (base.ToString() + "\ncause:\n" + _cause);
			}
			else
			{

				return (base.ToString());
			}
		}

		public virtual Throwable getCause()
		{
			return _cause;
		}

		/// <summary>
		/// Each overload prints the cause's trace first and then this exception's trace, both to
		/// the same destination.
		/// </summary>
		public override void printStackTrace()
		{
			if (_cause != null)
			{

				_cause.printStackTrace();
			}
			base.printStackTrace();
		}

		public override void printStackTrace(PrintStream s)
		{
			if (_cause != null)
			{

				_cause.printStackTrace(s);
			}
			base.printStackTrace(s);
		}

		public override void printStackTrace(PrintWriter w)
		{
			if (_cause != null)
			{

				_cause.printStackTrace(w);
			}
			base.printStackTrace(w);
		}

		/// <summary>
		/// Captures a throwable's printed trace as a string; t must not be null. The flush is
		/// needed because the PrintWriter can still hold buffered text, which reading the byte
		/// stream before flushing would miss.
		/// </summary>
		public static string toString(Throwable t)
		{
			ByteArrayOutputStream bos = new ByteArrayOutputStream();
			PrintWriter pw = new PrintWriter(bos);
			t.printStackTrace(pw);
			pw.flush();
			string trace = bos.ToString();

			pw.close();

			return (trace);
		}

		/// <summary>
		/// This exception's own trace, captured by the same method as the static toString.
		/// </summary>
		public virtual string getStackTraceAsString()
		{
			return (toString(this));
		}

		public override object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
	}

}

namespace com.quavanex.catjwsinfra
{
	using CATIMonitor = com.quavanex.catjsystem.catjsymonitor.CATIMonitor;
	/// <summary>
	/// Abstract lookup of services by id or by category table. One shared client implementation and
	/// one shared server implementation are created by name at run time.
	/// </summary>
	public abstract class CATServiceManager
	{
		public static CATIMonitor mon = com.quavanex.catjsystem.catjsymonitor.CATMonitorMgr.Get("CATServiceManager.WS");

		/// <summary>
		/// Created lazily by getInstance under the type lock; the code here never clears it.
		/// </summary>
		private static CATServiceManager _clientImpl;

		private static CATServiceManager _serverImpl;

		public abstract object findService(string iServiceId);

        public abstract Vector findServices(Hashtable categories);

        public abstract object getInterface(string serviceId);

        public CATServiceManager()
		{
		}

		/// <summary>
		/// Inside a server session (a servlet request or the C++ listener) the server manager
		/// answers, elsewhere the client one. Both are in the CATJWSInfra assembly and are found by
		/// name; each is created once and kept before its init runs, since init may ask for it.
		/// </summary>
		public static CATServiceManager getInstance()
		{
			// Read before taking the lock; whether the calling thread has a current session
			// decides which implementation it receives.
			bool inServer = com.quavanex.catjsystem.CATSession.getCurrentSession() != null;
			lock (typeof(CATServiceManager))
			{
				if (inServer)
				{
					if (_serverImpl == null)
						(_serverImpl = (CATServiceManager)Class.forName("com.quavanex.catjwsinfra.CATServiceManagerServer, CATJWSInfra").newInstance()).init();
					return _serverImpl;
				}
				if (_clientImpl == null)
					(_clientImpl = (CATServiceManager)Class.forName("com.quavanex.catjwsinfra.CATServiceManagerClient, CATJWSInfra").newInstance()).init();
				return _clientImpl;
			}
		}

		/// <summary>
		/// The default hook does nothing; getInstance calls it once, right after creating an
		/// implementation.
		/// </summary>
		public virtual void init()
		{
		}

		public virtual object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}

		public override string ToString()
		{
			string str = ObjectImpl.jloToString(this);
			if (str != null)
				return str;
			return base.ToString();
		}
	}

}

namespace com.quavanex.catjwsinfra
{
	using CATEnvironment = com.quavanex.catjsystem.catjsyenv.CATEnvironment;
	using CATIMonitor = com.quavanex.catjsystem.catjsymonitor.CATIMonitor;
	using CATIMonitorListener = com.quavanex.catjsystem.catjsymonitor.CATIMonitorListener;
	using CATMonitorManager = com.quavanex.catjsystem.catjsymonitor.CATMonitorManager;
	using CATServer = com.quavanex.catjsystem.CATServer;
	/// <summary>
	/// Process-wide holder for a CATEnvironment, set through init or setCurrentEnvironment and
	/// reached through getInstance.
	/// </summary>
	public class CATServiceUtilities : CATServer
	{

		private static CATServiceUtilities _instance = null;
		private static MonitorListener _listener = null;
		private static CATIMonitor _monitor = com.quavanex.catjsystem.catjsymonitor.CATMonitorMgr.Get("CATServiceUtilities.WS");
		private CATEnvironment _env = null;

		/// <summary>
		/// Every construction replaces the shared instance, so getInstance returns the last object
		/// built, whether it came from getInstance or from a direct new.
		/// </summary>
		public CATServiceUtilities()
		{
			_instance = this;
		}

		/// <summary>
		/// Creates an instance only when no constructor has run yet.
		/// </summary>
		public static CATServiceUtilities getInstance()
		{
			if (_instance == null)
			{

				_instance = new CATServiceUtilities();

			}
			return (_instance);
		}

		/// <summary>
		/// Stores the environment, which getCurrentEnvironment then returns in preference to any
		/// session's environment.
		/// </summary>
		public override void init(CATEnvironment iEnv)
		{
			_env = iEnv;
		}

		public virtual void setCurrentEnvironment(CATEnvironment iEnv)
		{
			_env = iEnv;
		}

		/// <summary>
		/// The environment the server gave this plugin; outside a server, the one of the current
		/// session (null when there is neither).
		/// </summary>
		public virtual CATEnvironment getCurrentEnvironment()
		{
			if (_env == null && com.quavanex.catjsystem.CATSession.getCurrentSession() != null)
				return com.quavanex.catjsystem.CATSession.getCurrentSession().getEnv();
			return _env;
		}

		/// <summary>
		/// Registers at most one console listener per process; later calls keep the first stream,
		/// even when they pass a different one.
		/// </summary>
		public static void activateConsole(PrintStream stream)
		{
			if (_listener == null)
			{
				_listener = new MonitorListener(stream);
				CATMonitorManager.addExternalListener(_listener);
			}
		}

        public override object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}

		public override string ToString()
		{
			string str = ObjectImpl.jloToString(this);
			if (str != null)
				return str;
			return base.ToString();
		}

		/// <summary>
		/// Writes each monitor message to the given stream, prefixed with "### " and with no added
		/// line break.
		/// </summary>
		private class MonitorListener : CATIMonitorListener
		{
			private PrintStream _stream;

			public MonitorListener(PrintStream stream)
			{
				_stream = stream;
				return ;
			}

			public virtual void writeToClient(string message)
			{
				_stream.print("### " + message);
			}

			public virtual object MemberwiseClone()
			{
				ObjectImpl.clone(this);

				return base.MemberwiseClone();
			}

			public override string ToString()
			{
				string str = ObjectImpl.jloToString(this);
				if (str != null)
					return str;
				return base.ToString();
			}
		}
	}

}

namespace com.quavanex.catjwsinfra
{
	/// <summary>
	/// Identifier wrapper that is compared by its string value.
	/// </summary>
	[Guid("63bfbb43-f610-4743-be27-d0bff30b5a9d")]
	public class SessionToken
	{
		private string _sessionId;

		public SessionToken()
		{
			// Default construction gives the token the text of a newly created CATUUID.
			_sessionId = (new com.quavanex.catjsystem.CATUUID()).ToString();
		}

		public virtual string getSessionId()
		{
			return this._sessionId;
		}

		public virtual void setSessionId(string iId)
		{
			this._sessionId = iId;
		}

		public SessionToken(string iSessionId)
		{
			this._sessionId = iSessionId;
		}

		/// <summary>
		/// Equal when the other object is a SessionToken whose id matches this one by compareTo, or
		/// when both ids are null; any other object gives false.
		/// </summary>
		public override bool Equals(object iObj)
		{
			if (iObj is SessionToken)
			{
				SessionToken iSessionToken = (SessionToken)iObj;
				string sessionId = iSessionToken.getSessionId();
				if (sessionId == null && _sessionId == null)
					return (true);
				if (sessionId != null && _sessionId != null)
				{
					if (StringImpl.compareTo(sessionId, _sessionId) == 0)
						return (true);
				}
			}
			return (false);
		}

		/// <summary>
		/// Hashes the id string when one is present; with a null id, the runtime's default hash is
		/// used.
		/// </summary>
		public override int GetHashCode()
		{
			if (_sessionId != null)
				return StringImpl.hashCode(_sessionId);
			else
				return (base.GetHashCode());
		}

		public virtual object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}

		public override string ToString()
		{
			string str = ObjectImpl.jloToString(this);
			if (str != null)
				return str;
			return base.ToString();
		}
	}

}

namespace com.quavanex.catjwsinfra
{
	using Holder = com.quavanex.catjwsinfra.catjwsitype.Holder;
	/// <summary>
	/// Mutable box whose public value field and accessors read and write the same token.
	/// </summary>
	public class SessionTokenHolder : Holder
	{
		public SessionToken value;

		public SessionTokenHolder()
		{
		}

		public SessionTokenHolder(SessionToken iValue)
		{
			this.value = iValue;
		}

		public virtual SessionToken getValue()
		{
			return this.value;
		}

		public virtual void setValue(SessionToken iValue)
		{
			value = iValue;
		}

		public virtual object MemberwiseClone()
		{
			ObjectImpl.clone(this);

			return base.MemberwiseClone();
		}

		public override string ToString()
		{
			string str = ObjectImpl.jloToString(this);
			if (str != null)
				return str;
			return base.ToString();
		}
	}

}

namespace com.quavanex.catjwsinfra
{

	/// <summary>
	/// Static text dumps and calendar comparisons. Each printer writes "null" for a null array and
	/// "[a, b]" otherwise.
	/// </summary>
	public class Utilities
	{
		/// <summary>
		/// One formatter shared by all calls. Its pattern gives month abbreviation, two-digit day,
		/// year, 12-hour time with seconds and milliseconds, then the AM/PM marker.
		/// </summary>
		private static SimpleDateFormat _formatter = new SimpleDateFormat	("MMM dd yyyy hh:mm:ss:SSSa");

		public static string printCalendar(GregorianCalendar iCalendar)
		{
			if (iCalendar != null)
			{
				return _formatter.format(iCalendar.getTime());
			}
			else
			{
				return "null";
			}
		}

		/// <summary>
		/// A separator goes before every element except the first, so {true, false} prints [true,
		/// false] and an empty array prints [].
		/// </summary>
		public static string printArray(bool[] iBooleanArray)
		{
			StringBuffer returnValue = new StringBuffer();
			if (iBooleanArray != null)
			{
				returnValue.append("[");
				for (int i = 0;i < iBooleanArray.Length;i++)
				{
					if (i > 0)
					{
						returnValue.append(", ");
					}
					returnValue.append(iBooleanArray[i]);
				}
				returnValue.append("]");
			}
			else
			{
				returnValue.append("null");
			}
			return returnValue.ToString();
		}

		public static string printArray(sbyte[] iByteArray)
		{
			StringBuffer returnValue = new StringBuffer();
			if (iByteArray != null)
			{
				returnValue.append("[");
				for (int i = 0;i < iByteArray.Length;i++)
				{
					if (i > 0)
					{
						returnValue.append(", ");
					}
					// The cast to int makes bytes print as signed numbers from -128 to 127.
					returnValue.append((int)iByteArray[i]);
				}
				returnValue.append("]");
			}
			else
			{
				returnValue.append("null");
			}
			return returnValue.ToString();
		}

		public static string printArray(short[] iShortArray)
		{
			StringBuffer returnValue = new StringBuffer();
			if (iShortArray != null)
			{
				returnValue.append("[");
				for (int i = 0;i < iShortArray.Length;i++)
				{
					if (i > 0)
					{
						returnValue.append(", ");
					}
					returnValue.append((int)iShortArray[i]);
				}
				returnValue.append("]");
			}
			else
			{
				returnValue.append("null");
			}
			return returnValue.ToString();
		}

		public static string printArray(int[] iIntArray)
		{
			StringBuffer returnValue = new StringBuffer();
			if (iIntArray != null)
			{
				returnValue.append("[");
				for (int i = 0;i < iIntArray.Length;i++)
				{
					if (i > 0)
					{
						returnValue.append(", ");
					}
					returnValue.append(iIntArray[i]);
				}
				returnValue.append("]");
			}
			else
			{
				returnValue.append("null");
			}
			return returnValue.ToString();
		}

		public static string printArray(long[] iLongArray)
		{
			StringBuffer returnValue = new StringBuffer();
			if (iLongArray != null)
			{
				returnValue.append("[");
				for (int i = 0;i < iLongArray.Length;i++)
				{
					if (i > 0)
					{
						returnValue.append(", ");
					}
					returnValue.append(iLongArray[i]);
				}
				returnValue.append("]");
			}
			else
			{
				returnValue.append("null");
			}
			return returnValue.ToString();
		}

		public static string printArray(float[] iFloatArray)
		{
			StringBuffer returnValue = new StringBuffer();
			if (iFloatArray != null)
			{
				returnValue.append("[");
				for (int i = 0;i < iFloatArray.Length;i++)
				{
					if (i > 0)
					{
						returnValue.append(", ");
					}
					returnValue.append(iFloatArray[i]);
				}
				returnValue.append("]");
			}
			else
			{
				returnValue.append("null");
			}
			return returnValue.ToString();
		}

		public static string printArray(double[] iDoubleArray)
		{
			StringBuffer returnValue = new StringBuffer();
			if (iDoubleArray != null)
			{
				returnValue.append("[");
				for (int i = 0;i < iDoubleArray.Length;i++)
				{
					if (i > 0)
					{
						returnValue.append(", ");
					}
					returnValue.append(iDoubleArray[i]);
				}
				returnValue.append("]");
			}
			else
			{
				returnValue.append("null");
			}
			return returnValue.ToString();
		}

		public static string printArray(string[] iStringArray)
		{
			StringBuffer returnValue = new StringBuffer();
			if (iStringArray != null)
			{
				returnValue.append("[");
				for (int i = 0;i < iStringArray.Length;i++)
				{
					if (i > 0)
					{
						returnValue.append(", ");
					}
					returnValue.append(iStringArray[i]);
				}
				returnValue.append("]");
			}
			else
			{
				returnValue.append("null");
			}
			return returnValue.ToString();
		}

		public static string printArray(GregorianCalendar[] iCalendarArray)
		{
			StringBuffer returnValue = new StringBuffer();
			if (iCalendarArray != null)
			{
				returnValue.append("[");
				for (int i = 0;i < iCalendarArray.Length;i++)
				{
					if (i > 0)
					{
						returnValue.append(", ");
					}
					// Elements go through printCalendar, so a null calendar inside the array
					// prints as null.
					returnValue.append(printCalendar(iCalendarArray[i]));
				}
				returnValue.append("]");
			}
			else
			{
				returnValue.append("null");
			}
			return returnValue.ToString();
		}

		/// <summary>
		/// Compares the formatted text of each calendar's instant, so two calendars naming the same
		/// millisecond match even when their own time zones or other settings differ.
		/// </summary>
		public static bool equals(GregorianCalendar iCalendar1, GregorianCalendar iCalendar2)
		{
			if (iCalendar1 == null)
			{
				if (iCalendar2 == null)
					return true;
				else
					return false;
			}
			else
			{
				if (iCalendar2 == null)
					return false;
			}
			if (!StringImpl.equals(printCalendar(iCalendar1), printCalendar(iCalendar2)))
				return false;
			return true;
		}

		/// <summary>
		/// Handles nulls as the single-calendar overload does, then checks the lengths, then
		/// compares each pair through that overload.
		/// </summary>
		public static bool equals(GregorianCalendar[] iCalendarArray1, GregorianCalendar[] iCalendarArray2)
		{
			if (iCalendarArray1 == null)
			{
				if (iCalendarArray2 == null)
					return true;
				else
					return false;
			}
			else
			{
				if (iCalendarArray2 == null)
					return false;
			}
			if (iCalendarArray1.Length != iCalendarArray2.Length)
				return false;
			for (int i = 0;i < iCalendarArray1.Length;i++)
			{
				if (!equals(iCalendarArray1[i], iCalendarArray2[i]))
					return false;
			}
			return true;
		}

		/// <summary>
		/// Returns null for a path with no parent; file itself must not be null.
		/// </summary>
		public static File getParentFile(File file)
		{
			return (file.getParent() != null) ? new File(file.getParent()) : null;
		}

		public virtual object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}

		public override string ToString()
		{
			string str = ObjectImpl.jloToString(this);
			if (str != null)
				return str;
			return base.ToString();
		}
	}

}

namespace com.quavanex.catjwsinfra
{

	using CATXmlApplication = com.quavanex.catjsystem.catjsyxmlapp.CATXmlApplication;
	using CATXmlDefaultNode = com.quavanex.catjsystem.catjsyxmlapp.CATXmlDefaultNode;
	using ICATXml = com.quavanex.catjsystem.catjsyxmlapp.ICATXml;
    using java.util;
	using ObjectImpl = com.ms.vjsharp.@lang.ObjectImpl;
    /**
 * Represents an XML element
 */
	public class XmlElement : CATXmlDefaultNode
	{

		public static readonly CATXmlApplication xmlApplication = new CATXmlApplication(java.lang.Class.FromType(typeof(XmlElement)));

		private const string XMLNS = "xmlns";

		/// <summary>
		/// The parent constructor casts the parent to XmlElement, so a parent of another ICATXml
		/// type makes that cast throw. The tag constructor leaves this field null, which ends the
		/// upward namespace search.
		/// </summary>
		private XmlElement soapParent;
		/// <summary>
		/// Prefix-to-URI table filled by endAttributes; the default namespace is stored under the
		/// empty prefix.
		/// </summary>
		private Hashtable ns;
		/// <summary>
		/// Creates an XmlElement
		/// </summary>
		/// <param name="parent">The parent node of this node</param>
		public XmlElement(ICATXml parent) : base(parent)
		{
			soapParent = (XmlElement)parent;
		}

		/**
		 * creates an element and sets its tag
		 */
		public XmlElement(string tag) : base(tag)
		{
		}

		/// <summary>
		/// The prefix is the tag text before the first colon, or empty for an unprefixed tag, which
		/// then resolves to the default namespace. Example: the tag soap:Body looks up soap.
		/// </summary>
		public virtual string getNamespaceURI()
		{
			string tag = getTag();
			int idx = StringImpl.indexOf(tag, ':');
			string prefix = (idx != - 1) ? StringImpl.substring(tag, 0, idx) : "";
			return getNamespaceURI(prefix);
		}

		/// <summary>
		/// Returns the text after the first colon, so a:b:c gives b:c and an unprefixed tag is
		/// returned whole.
		/// </summary>
		public virtual string getLocalName()
		{
			string tag = getTag();
			int idx = StringImpl.indexOf(tag, ':');
			if (idx == - 1)
				return tag;
			return StringImpl.substring(tag, idx + 1);
		}

		/// <summary>
		/// Checks this element's own declarations first, then walks up through soapParent; returns
		/// null when no ancestor declares the prefix.
		/// </summary>
		public virtual string getNamespaceURI(string prefix)
		{
			if (ns != null)
			{
				string answer = (string)ns.get(prefix);
				if (answer != null)
					return answer;
			}
			return (soapParent != null) ? soapParent.getNamespaceURI(prefix) : null;
		}

		/// <summary>
		/// Builds prefix:localName for the prefix bound to the URI; a null or empty prefix leaves
		/// the bare name. Example: a URI bound to xsi with localName type reads the attribute
		/// xsi:type.
		/// </summary>
		public virtual string getAttributeNS(string namespaceURI, string localName)
		{
			string tag = localName;
			string prefix = getPrefix(namespaceURI);
			if (prefix != null && StringImpl.length(prefix) > 0)
				tag = prefix + ":" + localName;
			return getAttributeValue(tag);
		}

		/// <summary>
		/// Returns a prefix bound to the URI here, otherwise asks the parent. With no match at the
		/// root it returns "", where getNamespaceURI returns null. If two prefixes share a URI,
		/// Hashtable key order decides which one is returned.
		/// </summary>
		public virtual string getPrefix(string nameSpaceURI)
		{
			if (ns != null)
			{
				Enumeration prefixes = ns.keys();
				while (prefixes.hasMoreElements())
				{
					string prefix = (string)prefixes.nextElement();
					// The key comes from the same table, so get returns that key's stored URI.
					if (ns.get(prefix).Equals(nameSpaceURI))
						return prefix;
				}
			}
			return (soapParent != null) ? soapParent.getPrefix(nameSpaceURI) : "";
		}

		/**
		 * Signal the end of adding attributes
		 */
		public override void endAttributes()
		{
			// The namespace table is filled only here, so lookups made before this call see none
			// of this element's declarations.
			base.endAttributes();

			Enumeration attrNames = getAttributeNames();
			while (attrNames.hasMoreElements())
			{
				string attrName = (string)attrNames.nextElement();
				// Matches on the start of the name: xmlns gives the empty prefix, xmlns:soap gives
				// soap, and any other name starting with xmlns gives its remainder.
				if (StringImpl.startsWith(attrName, XMLNS))
				{
					if (ns == null)
						ns = new Hashtable();
					string prefix = StringImpl.substring(attrName, StringImpl.length(XMLNS));
					if (StringImpl.length(prefix) > 0 && StringImpl.charAt(prefix, 0) == ':')
						prefix = StringImpl.substring(prefix, 1);
					string URI = getAttributeValue(attrName);
					// A repeated declaration for the same prefix overwrites the earlier one.
					ns.put(prefix, URI);
				}
			}
		}

		/**
		 * Returns the content of this node of the XML document.
		 * (@see CATXMLTreeNode#getContent) 
		 *
		 * @return The content of this node or "" if it has no content
		 */
		public override string getContent()
		{
			string superContent = base.getContent();
			return (superContent != null) ? superContent : "";
		}

		public override object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}

		public override string ToString()
		{
			string str = ObjectImpl.jloToString(this);
			if (str != null)
				return str;
			return base.ToString();
		}
	}

}

namespace com.quavanex.catjwsinfra
{
	/// <summary>
	/// COM view of a service exception's code, message, arguments and trace text, which
	/// CATServiceException implements. With an IUnknown-based layout, the order of declaration
	/// fixes each method's slot.
	/// </summary>
	[Guid("ca5d5bae-0f6b-45c2-9d05-30ffb3e57c11")]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface ICATServiceException
	{
		int getErrorCode();
		string getMessage();
		string[] getErrorArguments();
		string getStackTraceAsString();
	}

}
