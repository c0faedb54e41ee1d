// Part of the maker's framework (com.quavanex.catjsystem), used by 016 021 026 031 038.
namespace com.quavanex.catjsystem
{
	/// <summary>
	/// A named trace, one per name, switched on with activate(true). Activated traces print
	/// "[name] text" lines to standard output.
	/// </summary>
	public class CATTrace
	{
		private static readonly java.util.Hashtable _traces = new java.util.Hashtable();
		private readonly string _name;
		private bool _activated;

		private CATTrace(string name)
		{
			_name = name;
		}

		public static CATTrace getTrace(string name)
		{
			lock (_traces)
			{
				CATTrace trace = (CATTrace)_traces.get(name);
				if (trace == null) _traces.put(name, trace = new CATTrace(name));
				return trace;
			}
		}

		public static CATTrace getTrace(System.Type type)
		{
			return getTrace(type.FullName);
		}

		public virtual string getName() { return _name; }

		public virtual bool isActivated() { return _activated; }

		public virtual void activate(bool flag) { _activated = flag; }

		public virtual void println(string text)
		{
			if (_activated) java.lang.System.@out.println("[" + _name + "] " + text);
		}

		public virtual void printStackTrace(java.lang.Throwable t)
		{
			if (_activated)
			{
				java.lang.System.@out.println("[" + _name + "] " + t);
				t.printStackTrace(java.lang.System.@out);
			}
		}
	}
}
