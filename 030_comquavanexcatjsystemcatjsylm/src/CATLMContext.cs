using System;
using System.Collections;

using com.quavanex.catjsystem.catjsylm;

namespace com.quavanex.catjsystem.catjsylm
{
	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	public sealed class CATLMContext
	{
		
		public int id;
		public ArrayList transactions;
		
		/// <summary>
		/// Static and not synchronized, so ids are unique only while Make's lock serializes
		/// construction.
		/// </summary>
		private static int counter = 0;

		/* private constructor */
		//--------------------------------------------------------------------
		private CATLMContext()
		{
			id = counter++;
			transactions = new ArrayList();
		}


		/// <summary> 
		/// Returns the number of licenses(transactions) held by the context
		/// </summary>
		public int getTransactionCount()
		{
			return transactions.Count;
		}


		/// <summary> 
		/// Returns the Nth transaction of the context
		/// </summary>
		public CATLMTransaction getTransaction(int index)
		{
			// Index must be between 0 and getTransactionCount()-1; otherwise ArrayList throws
			// ArgumentOutOfRangeException.
			return (CATLMTransaction)(transactions[index]);
		}

		///<summary>
		///Returns the context id.</summary>
		public int getID()
		{
			return id;
		}


		///<summary>
		/// Context instanciation</summary>
		/// <returns>
		/// context</returns>
		public static CATLMContext Make()
		{
			// The lock exists to serialize the static counter increment in the constructor.
			lock (typeof(CATLMContext))
			{
				return new CATLMContext();
			}

		}

		///<summary>
		/// Adds a license (transaction) to the context.</summary>
		public void  addTransaction(CATLMTransaction transaction)
		{
			transactions.Add(transaction);
		}

		///<summary>
		/// Indicates whether the context contains the given license.</summary>
		public bool findTransaction(CATLMTransaction transaction)
		{
			return transactions.Contains(transaction);
		}

		///<summary>
		/// Removes the given license from the context.</summary>
		public CATLMTransaction removeTransaction(CATLMTransaction transaction)
		{
			if (transactions.Contains(transaction))
			{
				transactions.Remove(transaction);
				// Returns null when the transaction was absent, so callers can tell a removal from
				// a no-op.
				return transaction;
			}
			else
				return null;
		}
	}
}
