using System;
using com.quavanex.catjsystem.catjsylm;

namespace com.quavanex.catjsystem.catjsylm
{
	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	public sealed class InternalLMFactory
	{
		/// <summary>
		/// undefined low level License Manager</summary>
		public const int UNDEFINED = 0;
		/// <summary>
		/// Low Level License Manager is LUM</summary>
		public const int LUM_LM = 1;
		/// <summary>
		/// Low LEvel License Manager is DSLUM</summary>
		public const int DSLUM_LM = 2;

			
		///<summary>
		/// Gets the appropriate low level license manager. The which parameter is not yet used.
		/// It is ment to provide transparency when using different low level license call 
		/// systems like LUM or DSLUM</summary>
		/// <param name="which">
		/// What type of LM is desired ??? forced to DSLUM for now </param>
		public static InternalLM getLM(int which, int hbPeriod, bool trace)
		{
			// Overwrites the argument, so every caller gets DSLUMjni whatever it asks for,
			// including LUM_LM.
			which = DSLUM_LM;
			Console.Out.WriteLine("using DSLUMjni");

			switch (which)
			{
				case DSLUM_LM :
					return new DSLUMjni(hbPeriod, trace);
			}

			// Cannot be reached while which is forced above; if it were, callers would get null.
			Console.Out.WriteLine("?" + which);
			return null;
		}
    
	}
}
