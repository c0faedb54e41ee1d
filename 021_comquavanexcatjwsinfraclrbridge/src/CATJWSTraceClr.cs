/*
 * Binds to a named CATTrace and forwards printing and activation calls to it.
 */
namespace com.quavanex.catjwsinfra.clrbridge
{
	using com.quavanex.catjsystem;

	/// <summary>
	/// Summary description for CATJWSTraceClr.
	/// </summary>
	public class CATJWSTraceClr : ICATJWSTraceClr
	{
		private CATTrace _trace;

        public CATJWSTraceClr()
		{
		}

		public void bindTo(string traceName)
		{
        	// Call bindTo before println, isActive or setActive, because each of them uses _trace;
        	// calling it again rebinds to another named trace.
        	_trace = CATTrace.getTrace(traceName);
        }

        public void println(string value)
        {
        	_trace.println(value);
        }

        public bool isActive()
        {
            return _trace.isActivated();
        }

        public void setActive(bool value)
        {
        	_trace.activate(value);
        }
	}
}
