/*
 * Checks a database connection from the command line. When the first argument is "DB", the
 * remaining arguments build the "JSystem" persistency instance, and the program exits with 2 if
 * the connection check throws, or 0 otherwise.
 */
namespace com.quavanex.catjdeploymentutilities.catjdearchive
{
	
	
	using com.ms.vjsharp.cor;
	using System;
	using System.Runtime.CompilerServices;
	
	using com.ms.vjsharp.lang;
	
	using com.quavanex.catjsystem.catjsypersistency;
	
	public class CATCheckRuntime
	{
		public CATCheckRuntime() : base()
		{
		}
		// the program's entry point: runs the J# main
		public static void Main(System.String[] args) { main(args); }

		public static void  main(System.String[] args)
		{
			System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(com.ms.vjsharp.lang.ObjectImpl).TypeHandle);
			// Set to false before any persistency instance is created below.
			com.quavanex.catjsystem.catjsypersistency.jdbc.CATJDBCConnection._useDataSource = false;
			if (args.Length == 0)
				java.lang.System.exit(0);
			else
			{
				// Any first argument other than "DB" does nothing and falls through to the cleanup
				// and return.
				if (StringImpl.equals(args[0], "DB"))
				{
					{
						// The array is as long as args, so after the one-slot shift its last slot
						// is free: {"DB","a","b"} becomes {"a","b","obsolete"}, and "DB" alone
						// gives {"obsolete"}.
						System.String[] args_DB = new System.String[args.Length];
						{
							for (int i = 1; i < args.Length; i++)
								args_DB[i - 1] = args[i];
							args_DB[args_DB.Length - 1] = "obsolete";
							CATPersistencyManager.createInstance("JSystem", args_DB);
						}
						
						try
						{
							// Any exception here, not only a connection error, ends the program
							// with exit status 2.
							CATPersistencyManager.checkConnection("JSystem");
						}
						catch (System.Exception e)
						{
							// We return with the value 2 for NO-CONNECTION
							java.lang.System.exit(2);
						}
						
						java.lang.System.exit(0);
					}
				}
			}
			com.ms.vjsharp.util.Utilities.cleanupAfterMainReturns();
			return ;
		}
		[JavaFlags(0x408001)]
		public override System.String ToString()
		{
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
		[JavaFlags(0x408005), JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		public virtual System.Object  MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
	}
}
