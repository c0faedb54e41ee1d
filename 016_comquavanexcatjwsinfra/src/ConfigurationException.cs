namespace com.quavanex.catjwsinfra
{
	/// <summary>
	/// <b>Role</b>: Signals a configuration related exception related to the web
	/// service infrastructure.
	/// </summary>
	public class ConfigurationException : java.lang.Exception
	{

		/// <summary>
		/// <b>Role</b>: default constructor
		/// 
		/// </summary>
		public ConfigurationException() : this("", null)
		{
		}

		/// <summary>
		/// <b>Role</b>: constructor with string
		/// 
		/// </summary>
		public ConfigurationException(string message) : this(message, null)
		{
		}

		/// <summary>
		/// <b>Role</b>: constructor with message and cause
		/// 
		/// </summary>
		public ConfigurationException(string message, java.lang.Throwable cause) : base(message)
		{
			// The cause is kept in a field and passed to no base constructor, so it is only
			// visible through these overrides.
			this._cause = cause;
		}

		/// <summary>
		/// <b>Role</b>: Display the exception followed by the cause.
		/// 
		/// </summary>
		public override string ToString()
		{
			if (_cause != null)
			{
				// The cause is appended after a "cause:" line so both messages appear in logs.
				return base.ToString() + "\ncause:\n" + _cause;
			}

			return base.ToString();
		}

		public override void printStackTrace()
		{
			if (_cause != null)
			{
				// The cause trace is printed first, then this exception's own trace.
				_cause.printStackTrace();
			}

			base.printStackTrace();
		}

		public override void printStackTrace(java.io.PrintStream s)
		{
			if (_cause != null)
			{
				_cause.printStackTrace(s);
			}

			base.printStackTrace(s);
		}

		public override void printStackTrace(java.io.PrintWriter w)
		{
			if (_cause != null)
			{
				_cause.printStackTrace(w);
			}

			base.printStackTrace(w);
		}

		/// <summary>
		/// The cause of the exception.
		/// </summary>
		public java.lang.Throwable _cause;
	}
}
