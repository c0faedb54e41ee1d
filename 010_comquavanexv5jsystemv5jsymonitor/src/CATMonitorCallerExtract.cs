/*
 * Captures one chosen line of a stack trace printed into it, counting only string lines down from
 * a depth set beforehand.
 */
namespace com.quavanex.catjsystem.catjsymonitor
{
	public class CATMonitorCallerExtract : java.io.PrintWriter
	{
		public CATMonitorCallerExtract() : base(stringWriter)
		{
		}

		public override void println(string x)
		{
			// Depth 3 keeps the third string line, minus its first four characters.
			if ((--depth) == 0)
				value = x.Substring(4);
		}

		public override void println(object x)
		{
		}

		public override void println()
		{
		}

		public virtual string getValue()
		{
			return value;
		} // used by CATMonitor

		public virtual void setDepth(int depth)
		{
			this.depth = depth;
		} // used by CATMonitor 

		private string value;
		private int depth;
		private static java.io.StringWriter stringWriter = new java.io.StringWriter();
	}
}
