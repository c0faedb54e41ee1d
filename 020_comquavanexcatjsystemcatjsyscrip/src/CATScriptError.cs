/*
 * Defines the exception that the script engine raises for syntax errors, failed lookups and
 * failures inside called functions. Each instance carries a numeric code, the line and column
 * where the problem was found, and the text of that script line. getLongMessage combines these
 * with a caret under the column. When a cause is wrapped, every printStackTrace overload prints
 * the cause's trace instead of this one.
 */
namespace com.quavanex.catjsystem.catjsyscriptengine
{
	public class CATScriptError : java.lang.Exception
	{
		// codes
		/**
		 * no error
		 */
		public static int RC_OK = 0;
		/**
		 * internal errors
		 */
		public static int RC_INTERNAL_ERROR = 1000;
		/**
		 * script syntax errors
		 */
		public static int RC_SYNTAX_ERROR = 2000;
		/**
		 * function could not be found errors
		 */
		public static int RC_FUNCTION_NOT_FOUND = 3000;
		/**
		 * type could not be found errors
		 */
		public static int RC_TYPE_NOT_FOUND_ERROR = 3100;
		/**
		 * any exception thrown during function execution
		 */
		public static int RC_APPLICATION_ERROR = 4000;

		private int _code;
		private int _lineNb;
		private int _colNb;
		private java.lang.Throwable _ex;
		private string _curLine;

		/**
		 * constructor for exception thrown during function execution
		 */
		public CATScriptError(java.lang.Throwable exception, string message, int lineNb, int colNb, string curLine)
			: base(message)
		{
			// The cause is kept so that getLongMessage and printStackTrace can show the failure
			// from inside the called function.
			_ex = exception;
			_lineNb = lineNb;
			_colNb = colNb;
			_curLine = curLine;
			_code = RC_APPLICATION_ERROR;
		}

		/**
		 * constructor for other exception
		 */
		public CATScriptError(int code, string message, int lineNb, int colNb, string curLine)
			: base(message)
		{
			// Unlike the wrapping constructor, the caller chooses the code here and no cause is
			// kept, so getWrappedException returns null.
			_code = code;
			_lineNb = lineNb;
			_colNb = colNb;
			_curLine = curLine;
		}

		public virtual java.lang.Throwable getWrappedException() {
			return _ex;
		}

		public virtual string getLongMessage() {
			if(_ex != null)
				return getMessage() + " at line " + _lineNb + ":\nWrapping: " + _ex.getMessage() + "\n" + _curLine + "\n" + getCurCharArrow();

			return getMessage() + " at line " + _lineNb + ":\n" + _curLine + "\n" + getCurCharArrow();
		}

		public override void printStackTrace()
		{
			if(_ex != null)
				_ex.printStackTrace();
			else
				base.printStackTrace();
		}

		public override void printStackTrace(java.io.PrintStream iStream)
		{
			if(_ex != null)
				_ex.printStackTrace(iStream);
			else
				base.printStackTrace(iStream);
		}

		public override void printStackTrace(java.io.PrintWriter iWriter)
		{
			if(_ex != null)
				_ex.printStackTrace(iWriter);
			else
				base.printStackTrace(iWriter);
		}

		public virtual int getCode() {
			return _code;
		}

		public virtual int getLine() {
			return _lineNb;
		}

		public virtual int getColumn() {
			return _colNb;
		}

		public virtual string getScriptLine() {
			return _curLine;
		}

		public virtual string getCurCharArrow() {
			java.lang.StringBuffer buf = new java.lang.StringBuffer();
			// Writes colNb-1 spaces before the caret, so the column is 1-based: colNb 4 gives "
			// ^", and colNb 0 or 1 gives just "^".
			for(int i=0;i<_colNb-1;i++)
				buf.append(' ');
			buf.append('^');
			return buf.ToString();
		}
	}
}
