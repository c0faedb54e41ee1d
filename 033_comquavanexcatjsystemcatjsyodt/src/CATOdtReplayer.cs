/*
 * Runs a recorded script named by the first argument and turns the outcome into a return code. No
 * argument, or no readable input directory, gives RC_MISSING_ARG; a script error prints its long
 * message and stack and gives RC_INTERNAL_ERROR; a finished run gives RC_OK.
 */
using com.ms.vjsharp.cor;

namespace com.quavanex.catjsystem.catjsyodt
{
	[JavaInterfaces("1;com/quavanex/catjsystem/catjsyodt/CATIOdt;")]
	public class CATOdtReplayer : CATIOdt
	{
		// Replays a recorded script (catjsyscriptengine syntax) read from the ODT input directory;
		// the support's methods are the script's functions.
		public virtual int runOdt(CATIOdtSupport iSupport, System.String[] args)
		{
			if (args.Length < 1)
			{
				iSupport.printTrace("Usage: CATOdtReplayer <script file in ADL_ODT_IN>");
				return CATIOdt_Fields.RC_MISSING_ARG;
			}
			java.io.InputStream script = iSupport.readOdtInFile(args[0]);
			// readOdtInFile returns null after printing a trace when the ADL_ODT_IN property is
			// unset, so that case is also reported as a missing argument.
			if (script == null)
				return CATIOdt_Fields.RC_MISSING_ARG;
			try
			{
				com.quavanex.catjsystem.catjsyscriptengine.CATScriptInterpretor interpretor = new com.quavanex.catjsystem.catjsyscriptengine.CATScriptInterpretor(script);
				interpretor.addFunctionsProvider(iSupport);
				interpretor.run();
			}
			catch (com.quavanex.catjsystem.catjsyscriptengine.CATScriptError e)
			{
				iSupport.printStack(e.getLongMessage(), e);
				return CATIOdt_Fields.RC_INTERNAL_ERROR;
			}
			finally
			{
				// The stream is closed whether the run ends normally or with a script error; other
				// exceptions still propagate, after the close.
				script.close();
			}
			return CATIOdt_Fields.RC_OK;
		}

		[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[JavaFlags(4227077)]
		public virtual System.Object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
		
		[JavaFlags(4227073)]
		public override System.String ToString()
		{
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
	}
}
