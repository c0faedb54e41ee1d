using System;
using com.quavanex.catjsystem.catjsylm;

namespace com.quavanex.catjsystem.catjsylm
{
	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	public class CATLMTransaction
	{
		public int number;
		public int id;
		public int timestamp;
		public CATLMLicenseListener listener;
		public com.quavanex.catjsystem.catjsylm.CATLMProduct product;
		public bool manualCheck;

		private static int counter = 0;

		// ......................................

		//----------------------------------------------
		public CATLMTransaction(com.quavanex.catjsystem.catjsylm.CATLMProduct p, int tid, bool flag, com.quavanex.catjsystem.catjsylm.CATLMLicenseListener l)
		{
			
			// Static counter, not synchronized; number is for display in ToString, while id is the
			// low level manager's transaction id used for release.
			number = ++counter;
			product = p;
			id = tid;
			manualCheck = flag;
			listener = l;
			timestamp = setTimestamp();
		}

		///<summary>
		///Set the current timestamp.</summary>
		///<returns>
		///The timestamp, in seconds since 1970-01-01 UTC.</returns>
		public virtual int setTimestamp()
		{
			// Seconds since 1970 cast to int; this overflows after early 2038.
			timestamp = (int)((DateTime.UtcNow.Ticks - 621355968000000000) / 10000000);
			return timestamp;
		}

		/// <summary> 
		/// Returns the product.
		/// </summary>
		public virtual com.quavanex.catjsystem.catjsylm.CATLMProduct getProduct()
		{
			return product;
		}
    
		/// <summary> 
		/// returns a string representation of this transaction.
		/// </summary>
		public override string ToString()
		{
			return ("<Transaction " + number + "/" + id + ">");
		}
	}
}
