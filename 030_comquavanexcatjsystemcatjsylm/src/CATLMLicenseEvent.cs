using com.quavanex.catjsystem.catjsylm;

namespace com.quavanex.catjsystem.catjsylm
{
	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	public class CATLMLicenseEvent
	{
		/// <summary>
		/// Null after the default constructor until setTransaction is called, so listeners must
		/// check for null.
		/// </summary>
		private CATLMTransaction transaction;

		// ......................................

		/// <summary> 
		/// Creates a new event. default constructor.
		/// </summary>
		public CATLMLicenseEvent()
		{
			transaction = null;
		}


		/// <summary> 
		/// Creates a new event from a transaction.
		/// </summary>
		public CATLMLicenseEvent(CATLMTransaction tran)
		{
			transaction = tran;
		}



		/// <summary> 
		/// Sets the transaction.
		/// </summary>
		public virtual void  setTransaction(CATLMTransaction tran)
		{
			transaction = tran;
		}


		/// <summary> 
		/// Gets the transaction.
		/// </summary>
		public virtual CATLMTransaction getTransaction()
		{
			return transaction;
		}
	}
}
