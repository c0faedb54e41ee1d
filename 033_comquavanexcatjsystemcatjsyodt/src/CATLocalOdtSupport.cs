using com.quavanex.catjsystem.catjsymonitor;
using com.ms.vjsharp.cor;

namespace com.quavanex.catjsystem.catjsyodt
{
	
	/// <summary>
	/// Odt implementation for standard console outputs.
	/// <BR><B>Role:</B>CATLocalOdtSupport allows to define an implementation of the 
	/// <CODE>CATIOdtSupport</CODE> interface based on standard console output and Unix/Dos files.
	/// </summary>
	public class CATLocalOdtSupport : CATCommonOdtSupport
	{
		
		/// <summary>
		/// Creates an ODT implementation which use standard console outputs.
		/// </summary>
		/// <param name="iEnv">
		/// Environment of ODT executable
		/// </param>
		[JavaThrownExceptions("1;java/lang/RuntimeException;")]
		public CATLocalOdtSupport(CATSession iSession, java.util.Properties iEnv):base(iSession)
		{
			// getenv reads this table, while getProperty reads the JVM system properties, so the
			// two lookups can answer differently for the same name.
			this._env = iEnv;
		}
		
		private java.util.Properties _env;
		
		/// <summary>
		/// Get name of ODT management file (ODT_LOG_NAME)
		/// </summary>
		public override System.String getOdtName()
		{
			return getProperty("ODT_LOG_NAME");
		}
		
		/// <summary>
		/// Returns properties informations based on iVarName.
		/// </summary>
		/// <param name="iVarName">Key of property</param>
		public override System.String getenv(System.String iVarName)
		{
			// A key that is absent from the environment file returns null.
			return _env.getProperty(iVarName);
		}
		
		public override System.String getProperty(System.String iName)
		{
			return java.lang.System.getProperty(iName);
		}
		
		/// <summary>
		/// Activates a trace class.
		/// </summary>
		/// <param name="iTraceName">Possible value for this parameter are:<BR>
		/// <TABLE BORDER="1">
		/// <TR>
		/// <TD><CODE>
		/// com.quavanex.catjsystem.catjsyodt.CATOdtLogging<BR>
		/// com.quavanex.catjsystem.catjsyodt.CATOdtReplayer<BR>
		/// com.quavanex.catjsystem.catjsyodt.CATLocalOdtStarter<BR>
		/// com.quavanex.catjsystem.catjsyodt.CATRemoteOdtStarter<BR>
		/// com.quavanex.catjsystem.catjsyodt.CATLocalOdtSupport<BR>
		/// com.quavanex.catjsystem.catjsyodt.CATApplyOdtSupport<BR>,
		/// com.quavanex.catjsystem.catjsyodt.CATRemoteOdtSupport<BR>
		/// </CODE></TD>
		/// </TR>
		/// </TABLE>
		/// </param>
		public override void  activateTrace(System.String iTraceName)
		{
			CATIMonitor mon = CATMonitorManager.get(iTraceName);
			// Tracing is switched on only when level 1 is not already active, so repeated calls do
			// nothing more.
			if (mon.isTracing(CATIMonitor_Fields.M_kGeneralTrace) == false)
			{
				CATMonitorManager.activateTrace(iTraceName, true);
			}
		}
		
		
		/// <summary>
		/// Returns input stream of required file. File are located in subdirectory, if a file separator is used.
		/// A FileNotFoundException is thrown in case of error.
		/// </summary>
		/// <param name="iFileName">: File name</param>
		[JavaThrownExceptions("1;java/io/FileNotFoundException;")]
		public override java.io.InputStream readFile(System.String iFileName)
		{
			return new java.io.FileInputStream(iFileName);
		}
		
		
		/// <summary>
		/// Returns output stream of required file. File are located in subdirectory, if a file separator is used.
		/// A FileNotFoundException is thrown in case of error.
		/// No new line is automaticaly inserted at the end of buffer.
		/// </summary>
		/// <param name="iFileName">: File name</param>
		[JavaThrownExceptions("1;java/io/IOException;")]
		public override java.io.OutputStream writeFile(System.String iFileName)
		{
			java.io.File file = new java.io.File(iFileName);
			// getParent is null for a bare file name, and then the file is created in the current
			// directory.
			System.String parent = file.getParent();
			if (parent != null)
			{
				java.io.File dir = new java.io.File(parent);
				if (!dir.exists())
					dir.mkdirs();
			}
			return new java.io.FileOutputStream(file);
		}
		
		/// <summary>
		/// Output a string.
		/// </summary>
		/// <param name="iMessage">String</param>
		public override void  printTrace(System.String iMessage)
		{
			CATTools.printLine(iMessage);
		}
		
		/// <summary>
		/// Output a framed title string.
		/// </summary>
		/// <param name="iMessage">: Title string</param>
		public override void  printTitle(System.String iMessage)
		{
			java.lang.System.@out.println("");
			CATTools.printFramed(iMessage, true, true);
		}
		
		/// <summary>
		/// Output a string and stack trace.
		/// </summary>
		/// <param name="iMessage">: String</param>
		/// <param name="iThrow">: exception</param>
		public override void  printStack(System.String iMessage, java.lang.Throwable iThrow)
		{
			// With a null message the exception text is used as the frame title; iThrow must
			// therefore be non-null.
			if (iMessage == null)
				iMessage = iThrow.getMessage();
			java.lang.System.@out.println("");
			CATTools.printFramed(iMessage, true, true);
			CATTools.printFramed(CATTools.getStack(iThrow), false, false);
		}
		
		public override int getMode()
		{
			// LOCAL_MODE marks the local, console-based runtime.
			return CATIOdtSupport_Fields.LOCAL_MODE;
		}
	}
}
