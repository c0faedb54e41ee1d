/*
 * Implements the manager on COM+ Enterprise Services, reading and voting through ContextUtil on
 * the caller's current context. runTransactional picks one of two nested serviced components: one
 * always starts a fresh transaction and the other joins the caller's transaction. Each runs the
 * callback and votes according to whether it threw. Listener registration keeps one
 * CATTransactionListenerWrapper per transaction Guid in _wrapperTable, advised on that
 * transaction's outcome-events connection point, and the wrapper removes itself through
 * unregisterTransactionWrapper when the outcome arrives. COM errors are rethrown as
 * CATTransactionException, and begin is not supported.
 */
using System;
using System.Threading;
using System.Runtime.InteropServices;
using System.EnterpriseServices;
using System.EnterpriseServices.CompensatingResourceManager;
using java.lang;
namespace com.quavanex.catjsystem.catjsytransaction
{
	public class CATTransactionManagerImpl: CATTransactionManager
	{
		/// <summary>
		/// Each instance runs in a COM+ transaction of its own, so the callback's work commits or
		/// aborts apart from any caller transaction.
		/// </summary>
		[Transaction(TransactionOption.RequiresNew, Timeout=-1)]
		public class MyTransactionRequiresNew: ServicedComponent
		{
			
			public  MyTransactionRequiresNew()
			{
			}


			/// <java-throws><type name="java.lang.Exception"/></java-throws>
			public virtual  void  runTransactional(ICATTransactional iMethod, object iExtraInfo)
			{
            bool succeeded=false;
            try
            {
            	iMethod.runTransactional(iExtraInfo);
               succeeded = true;
            }
            finally
            {
               // On success SetComplete lets this root object's transaction commit when the call
               // returns; on an exception SetAbort dooms the transaction and the exception still
               // propagates after the vote.
               if (succeeded) ContextUtil.SetComplete(); else ContextUtil.SetAbort();
            }
			}

			}

		
		/// <summary>
		/// Joins the caller's transaction if there is one, so the callback's vote counts toward the
		/// caller's outcome.
		/// </summary>
		[Transaction(TransactionOption.Required, Timeout=-1)]
		public class MyTransactionRequired: ServicedComponent
		{
			public  MyTransactionRequired()
			{
			}

			/// <java-throws><type name="java.lang.Exception"/></java-throws>
			public virtual  void  runTransactional(ICATTransactional iMethod, object iExtraInfo)
			{
            bool succeeded=false;
            try
            {
            	iMethod.runTransactional(iExtraInfo);
               succeeded = true;
            }
            finally
            {
               // Only a failure votes; on success the vote is left as it was and the object is not
               // marked done, so the enclosing transaction decides the outcome.
               if (!succeeded) ContextUtil.MyTransactionVote = TransactionVote.Abort;
            }
			}

			}

		/// <summary>
		/// Maps a transaction Guid to the wrapper advised on it; register and unregister both lock
		/// the table itself.
		/// </summary>
		private System.Collections.Hashtable _wrapperTable;

		public  CATTransactionManagerImpl()
   {
      _wrapperTable = new System.Collections.Hashtable();
   }

		/// <java-throws><type name="com.quavanex.catjsystem.catjsytransaction.CATTransactionException"/></java-throws>
		public override CATTransactionId  getTransactionId()
   {
      CATTransactionId res=null;
      try
      {
         // Outside a transaction the method returns null rather than an id.
         if (ContextUtil.IsInTransaction)
         {
            res = new CATTransactionId(ContextUtil.TransactionId.ToString());
         }
      }			
      catch (System.Runtime.InteropServices.COMException ce)
      {
         throw new CATTransactionException(ce.Message);
      }
     return res;
	}
	
	/// <java-throws><type name="com.quavanex.catjsystem.catjsytransaction.CATTransactionException"/></java-throws>
	public override void  begin()
   {
		// Transactions start only through runTransactional, so an explicit begin always fails.
		throw new CATTransactionException("Begin Tx Not Supported");
   }

	/// <java-throws><type name="com.quavanex.catjsystem.catjsytransaction.CATTransactionException"/></java-throws>
	public override void  commit()
   {
      if (ContextUtil.IsInTransaction)
      {
         try
         {
            // SetComplete only votes to commit and marks the current object done; COM+ settles the
            // outcome afterwards.
            ContextUtil.SetComplete();
         }
         catch (System.Runtime.InteropServices.COMException ce)
         {
            throw new CATTransactionException(ce.Message);
         }
      }
      else
         throw new CATTransactionException("No current Tx");
   }
	
	/// <java-throws><type name="com.quavanex.catjsystem.catjsytransaction.CATTransactionException"/></java-throws>
	public override void  rollback()
   {
      if (ContextUtil.IsInTransaction)
      {
         try
         {
            // SetAbort votes to abort and marks the current object done, which dooms the whole
            // transaction.
            ContextUtil.SetAbort();
         }
         catch (System.Runtime.InteropServices.COMException ce)
         {
            throw new CATTransactionException(ce.Message);
         }
      }
      else
         throw new CATTransactionException("No current Tx");
   }
	
	/// <java-throws><type name="com.quavanex.catjsystem.catjsytransaction.CATTransactionException"/></java-throws>
	public override void  setRollbackOnly()
   {
      try
      {
         // Unlike commit and rollback, no transaction check is made first; any COMException from
         // setting the vote is rethrown as CATTransactionException.
         ContextUtil.MyTransactionVote = TransactionVote.Abort;
      }
      catch (System.Runtime.InteropServices.COMException ce)
      {
         throw new CATTransactionException(ce.Message);
      }
   }
	
	/// <java-throws><type name="com.quavanex.catjsystem.catjsytransaction.CATTransactionException"/></java-throws>
	public override int  getStatus()
   {
      // Only TX_NO_TRANSACTION or TX_ACTIVE can come back from this method.
      int res=CATTransactionStatus.TX_NO_TRANSACTION;
      try
      {
         if (ContextUtil.IsInTransaction)
            res = CATTransactionStatus.TX_ACTIVE;
      }
      catch (System.Runtime.InteropServices.COMException ce)
      {
         throw new CATTransactionException(ce.Message);
      }
      return res;
   }
	
	/// <java-throws><type name="com.quavanex.catjsystem.catjsytransaction.CATTransactionException"/></java-throws>
	public override void  registerTransactionListener(CATTransactionListener iListener)
   {
    try
    {
      // Outside a transaction the listener is silently dropped; any failure below is
      // reported to the caller as a CATTransactionException.
      if (ContextUtil.IsInTransaction)
      {
         System.Guid id=ContextUtil.TransactionId;
         // The lock makes lookup and insert one step, so two threads in the same transaction share
         // one wrapper instead of advising twice.
         lock (_wrapperTable)
         {
         CATTransactionListenerWrapper listener=(CATTransactionListenerWrapper)_wrapperTable[id];
         if (listener == null)
         {
            // The COM transaction object is cast to its connection-point container to find the
            // source of outcome events.
            ITransaction t=(ITransaction)ContextUtil.Transaction;
            UCOMIConnectionPointContainer container = (UCOMIConnectionPointContainer) t;
            UCOMIConnectionPoint connectionPoint=null;
            // This IID matches the Guid on ITransactionOutcomeEvents, which the wrapper
            // implements.
            Guid outcomeEventsIid = new Guid("3A6AD9E2-23B9-11cf-AD60-00AA00A74CCD");				
            container.FindConnectionPoint(ref outcomeEventsIid,out connectionPoint);
            listener = new CATTransactionListenerWrapper(id);
            int adviseCookie=0;
            // After Advise the wrapper receives outcome events; it keeps the cookie so it can
            // Unadvise itself later.
            connectionPoint.Advise(listener,out adviseCookie);
            listener.receiveUCOMConnectionPointInfo(connectionPoint,adviseCookie);
            // The wrapper is stored only after Advise succeeds, so if any step throws, no entry is
            // left and the next registration tries again.
            _wrapperTable[id]=listener;
         }
         // The listener is added even if it was added before, so a duplicate is notified twice.
         listener.addTransactionListener(iListener);
         }
      }
    }
    catch (System.Exception e)
    {
      throw new CATTransactionException(e.Message);
    }
   }

	public virtual void  unregisterTransactionWrapper(System.Guid iTxID)
   {
		lock (_wrapperTable)
		{
			// Removing an absent Guid does nothing, so a repeated unregister is harmless.
			_wrapperTable.Remove(iTxID);
		}
   }

	/// <java-throws><type name="java.lang.Exception"/></java-throws>
	public override void  runTransactional(bool iNewTransaction, ICATTransactional iMethod, object iExtraInfo)
   {
		try
      {
       	// For example, iNewTransaction false outside a transaction still takes the new-transaction
       	// path, because there is nothing to join.
       	if (iNewTransaction || !ContextUtil.IsInTransaction)
         	new MyTransactionRequiresNew().runTransactional(iMethod,iExtraInfo);
      	else
      		new MyTransactionRequired().runTransactional(iMethod,iExtraInfo);
      }
      catch(ThreadAbortException  exp)
      {      
         java.lang.System.@out.println(exp.ToString());
         // ResetAbort cancels the pending thread abort, so the thread survives and the failure is
         // reported as a java.lang.Exception.
         System.Threading.Thread.ResetAbort() ;  
			throw new java.lang.Exception("Transaction failed due to ThreadAbortException");       
      }
		catch(System.Runtime.InteropServices.COMException comExp)
      {
		  // The COM error's details are not passed on; callers see only this message.
		  throw new RuntimeException("COMException has occured");
      }

	}
}
}
