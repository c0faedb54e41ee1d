/*
 * Java-style checked exception carrying only a message, thrown by the transaction manager to wrap
 * COM and context failures.
 */
using System;
using System.EnterpriseServices;
using System.EnterpriseServices.CompensatingResourceManager;
using java.lang;
namespace com.quavanex.catjsystem.catjsytransaction
{
	public class CATTransactionException: java.lang.Exception
	{
		public  CATTransactionException(string iMessage): 
         base(iMessage){}
	}
}
