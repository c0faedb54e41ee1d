namespace com.quavanex.catjsystem.catjsyodt
{

	// the interface's constants (interfaces hold no constants on net48)
	public static class CATIOdtSupport_Fields
	{
		/// <summary>  Transport mode: object calls are shared.</summary>
		public const int LOCAL_MODE = 1;
		
		/// <summary>  Transport mode: object calls are serialized.</summary>
		public const int REMOTE_MODE = 2;
	}

	public interface CATIOdtSupport
	{
		
		/// <summary>  Gets the Odt name.</summary>
		System.String getOdtName();
		
		/// <summary>
		/// Looks up a setting handed to the application by Odt.
		/// </summary>
		System.String getProperty(System.String iName);
		
		System.String getenv(System.String iVarName);
		
		CATSession getSession();
		
		/// <summary>
		/// Returns LOCAL_MODE or REMOTE_MODE.
		/// </summary>
		int getMode();
		
		/// <summary>
		/// Turns on the trace with the given name.
		/// </summary>
		void  activateTrace(System.String iTraceName);
		
		/// <summary>  Prints a trace.</summary>
		void  printTrace(System.String iMessage);
		
		/// <summary>  Prints a title.</summary>
		void  printTitle(System.String iMessage);
		
		/// <summary>  Prints a stack trace.</summary>
		void  printStack(System.String iMessage, java.lang.Throwable iThrow);
		
		/// <summary>  Access to the Odt input file system.</summary>
		java.io.InputStream  readOdtInFile(System.String iFileName);
		
		/// <summary>  Access to the Odt output file system.</summary>
		java.io.OutputStream  writeOdtOutFile(System.String iFileName);
		
		/// <summary>  Access to the Odt temporary file system.</summary>
		java.io.InputStream  readOdtTmpFile(System.String iFileName);
		
		/// <summary>  Access to the Odt temporary file system.</summary>
		java.io.OutputStream  writeOdtTmpFile(System.String iFileName);
	}
}
