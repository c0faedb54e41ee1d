/*
 * Abstract entry point for transaction control, with a lazily created process-wide instance.
 * getInstance loads CATTransactionManagerImpl by name through the Java class loader on the first
 * call made while _activateTxManager is true. Until then, or if loading fails, it returns null.
 * Subclasses supply status, begin, commit, rollback, rollback-only marking, id lookup, listener
 * registration and running a callback inside a transaction.
 */
using System;
using System.EnterpriseServices;
using System.EnterpriseServices.CompensatingResourceManager;
using java.lang;
namespace com.quavanex.catjsystem.catjsytransaction
{
	public abstract class CATTransactionManager
	{
	/// <summary>
	/// Checked only while no instance exists; set it to true before the first getInstance call that
	/// should create the manager, and once created the instance is returned whatever its value.
	/// </summary>
	public static bool _activateTxManager;
	private static CATTransactionManager _instance;

	public static CATTransactionManager getInstance()
   {
		// Locking on the type object makes the check and the creation one atomic step, so
		// concurrent callers share a single instance.
		lock(typeof(CATTransactionManager))
      {
		   if (_instance == null && _activateTxManager)
         {
            try
            {
		         java.lang.Class cl=java.lang.Class.forName("com.quavanex.catjsystem.catjsytransaction.CATTransactionManagerImpl");
		         _instance = (CATTransactionManager) cl.newInstance();
            }
            catch (System.Exception e)
            {
		      	Throwable e2;
		      	java.lang.System.@out.println((e2 = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e)).toString());
		      	e2.printStackTrace();
               // A failed load leaves the instance null, so a later call with the flag still set
               // tries again.
               _instance = null;
            }
         }
      return _instance;
		}
	}


	/// <java-throws><type name="java.lang.Exception"/></java-throws>
	public abstract void  runTransactional(bool iNewTransaction, ICATTransactional iMethod, object iExtraInfo);
	
	/// <java-throws><type name="com.quavanex.catjsystem.catjsytransaction.CATTransactionException"/></java-throws>
	public abstract int  getStatus();
	
	/// <java-throws><type name="com.quavanex.catjsystem.catjsytransaction.CATTransactionException"/></java-throws>
	public abstract void  begin();
	
	/// <java-throws><type name="com.quavanex.catjsystem.catjsytransaction.CATTransactionException"/></java-throws>
	public abstract void  commit();

	/// <java-throws><type name="com.quavanex.catjsystem.catjsytransaction.CATTransactionException"/></java-throws>
	public abstract void  rollback();
	
	/// <java-throws><type name="com.quavanex.catjsystem.catjsytransaction.CATTransactionException"/></java-throws>
	public abstract void  setRollbackOnly();
	
	/// <java-throws><type name="com.quavanex.catjsystem.catjsytransaction.CATTransactionException"/></java-throws>
	public abstract CATTransactionId  getTransactionId();
	
	/// <java-throws><type name="com.quavanex.catjsystem.catjsytransaction.CATTransactionException"/></java-throws>
	public abstract void  registerTransactionListener(CATTransactionListener iListener);}
	}
