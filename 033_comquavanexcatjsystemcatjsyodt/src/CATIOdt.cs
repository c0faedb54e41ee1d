namespace com.quavanex.catjsystem.catjsyodt
{

	// the interface's constants (interfaces hold no constants on net48)
	public static class CATIOdt_Fields
	{
		/// <summary>  Exit code: no issue.</summary>
		public const int RC_OK = 0;
		
		/// <summary>  Exit code: unexpected error.</summary>
		public const int RC_INTERNAL_ERROR = 128;
		
		/// <summary>  Exit code: an argument was missing.</summary>
		public const int RC_MISSING_ARG = 129;
		
		/// <summary>  Exit code: could not connect proxy back to odt on a remote machine.</summary>
		public const int RC_CONNECTION_FAILED = 102;
	}

	public interface CATIOdt
	{
		/// <summary>
		/// Runs the test with the given arguments and returns one of the RC_ exit codes.
		/// </summary>
		int  runOdt(CATIOdtSupport iSupport, System.String[] args);
	}
}
