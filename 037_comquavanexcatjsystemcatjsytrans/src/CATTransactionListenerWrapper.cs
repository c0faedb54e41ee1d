/*
 * Receives COM transaction outcome events for one transaction and passes them on to the registered
 * listeners. The manager creates one wrapper per transaction Guid, advises it on the transaction's
 * connection point, and then hands it the connection point and cookie. On commit or abort, each
 * listener gets afterCompletion with TX_COMMITTED or TX_ROLLEDBACK in registration order. The
 * wrapper then unadvises itself and removes its entry from the manager's table.
 */
using System;
using System.Runtime.InteropServices;
using System.EnterpriseServices;
using System.EnterpriseServices.CompensatingResourceManager;
using java.lang;
namespace com.quavanex.catjsystem.catjsytransaction
{
	[Guid("970a98df-37ce-4770-80e9-5b4ffb27efe0"),ComVisible(true)]
	public class CATTransactionListenerWrapper: ITransactionOutcomeEvents
	{
	private System.Guid _txID;
	private java.util.Vector _listeners;
	private UCOMIConnectionPoint _connectionPoint;
	/// <summary>
	/// Cookie returned by Advise; Unadvise needs this same value to detach the sink.
	/// </summary>
	private int _adviseCookie;

	public CATTransactionListenerWrapper()
   {
   }
	
	public CATTransactionListenerWrapper(System.Guid iTxID)
   {
      _txID = iTxID;
   }

        public virtual void Aborted(IntPtr pboidReason,int fRetaining,IntPtr pNewUOW,int hr)
        {
         java.lang.System.@out.println("Transaction abort");
         if (_listeners != null)
         {
            for (int i=0;i < _listeners.size(); ++i)
               ((CATTransactionListener) _listeners.elementAt(i)).afterCompletion(CATTransactionStatus.TX_ROLLEDBACK);
         }
         // Runs only after every listener returns; an exception from a listener skips it, leaving
         // the wrapper advised and in the table.
         unregisterComponent();
      }
	
        public virtual void Committed(int fRetaining,IntPtr pNewUOW,int hr)
        {
         java.lang.System.@out.println("Transaction commit");
         if (_listeners != null)
         {
            for (int i=0;i < _listeners.size(); ++i)
               ((CATTransactionListener) _listeners.elementAt(i)).afterCompletion(CATTransactionStatus.TX_COMMITTED);
         }
         unregisterComponent();
      }

        /// <summary>
        /// Heuristic and in-doubt outcomes reach no listener and leave the wrapper registered.
        /// </summary>
        public virtual void HeuristicDecision(uint dwDecision,IntPtr pboidReason,int hr)
        {
        }

        public virtual void Indoubt()
        {
        }

	public virtual void  addTransactionListener(CATTransactionListener iListener)
   {
      // Created on first registration, so a wrapper that never gets a listener notifies no one.
      if (_listeners == null)
         _listeners = new java.util.Vector();
      _listeners.addElement(iListener);
   }
	
	public virtual void  receiveUCOMConnectionPointInfo(UCOMIConnectionPoint iConnectionPoint,int iAdviseCookie)
   {
      _connectionPoint = iConnectionPoint;
      _adviseCookie = iAdviseCookie;
   }
	
	private void  unregisterComponent()
   {
      if (_connectionPoint != null)
      {
         try
         {
            // A COMException from Unadvise is swallowed, so the table entry below is still
            // removed.
            _connectionPoint.Unadvise(_adviseCookie);
         }
         catch (System.Runtime.InteropServices.COMException ignored)
         {
         }
      }
      CATTransactionManager tMgr=CATTransactionManager.getInstance();
      // Only the concrete manager keeps the wrapper table; if getInstance returns null or another
      // type, nothing is removed.
      if (tMgr is CATTransactionManagerImpl)
         ((CATTransactionManagerImpl) tMgr).unregisterTransactionWrapper(_txID);
   }}
	}
