using System;
using System.Collections;
using System.Threading;

using com.quavanex.catjsystem.catjsylm;

namespace com.quavanex.catjsystem.catjsylm
{

	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	public class CATLM : java.lang.Thread, LicenseManager
	{
		/// <summary>
		/// Dump products</summary>
		public const int DUMP_PRODUCTS = 1;

		/// <summary>
		/// Dump frameworks</summary>
		public const int DUMP_FRAMEWORKS = 2;

		/// <summary>
		/// Dump options</summary>
		public const int DUMP_OPTIONS = 4;

		/// <summary>
		/// Dump workbenches</summary>
		public const int DUMP_WORKBENCHES = 8;

		/// <summary>
		/// dump everything</summary>
		public const int DUMP_ALL = 15;

		/// <summary>
		/// Period in milliseconds passed to the low level manager and returned by getHeartbeat;
		/// fixed at 1000 by both constructors.
		/// </summary>
		private readonly int CHECK_PERIOD;

		private java.lang.Thread checkingThread;
		/// <summary>
		/// True while at least one transaction is held; request sets it and starts the checking
		/// thread, and the last release clears it and interrupts that thread.
		/// </summary>
		private bool running;
		private bool traceOn = true;

		private ComponentDB cdb;
		private InternalLM lm;
		private Hashtable transactions;
		private int iterationCount = 0;
		private Type lmClass;
		private ArrayList listeners;
		/// <summary>
		/// Static, so initialize runs lm.init and cdb.init once per process even if a second CATLM
		/// is built.
		/// </summary>
		private static bool inited;
		/// <summary>
		/// Set by the public constructor as well as by Make, so after an LM tool builds a CATLM,
		/// Make returns that instance instead of building another.
		/// </summary>
		private static bool catlmMade;
		private static CATLM _catlm;




		///<summary>
		///Internal Constructor to be used between CATJPPM and CATJLM</summary>
		/// <param name="iICPath">
		/// Where to search the .ic file</param>
		/// <param name="itraceOn">
		/// true or false, degree of verbosity</param>
		private CATLM(string iICPath, bool itraceOn)
		{
			CHECK_PERIOD = 1000;

			traceOn = itraceOn;
			transactions = new Hashtable();
			cdb = new ComponentDB(iICPath, traceOn);
			lm = InternalLMFactory.getLM(InternalLMFactory.LUM_LM, CHECK_PERIOD, traceOn);
			// Placeholder thread so release can call interrupt before any request has started one;
			// request replaces it.
			checkingThread = new java.lang.Thread(this);
			running = false;
			listeners = new ArrayList();
		}

		///<summary>
		///Constructor to be called by LM tool</summary>
		/// <param name="iICPath">
		/// Where to search the .ic file</param>
		public CATLM(string iICPath)
		{
			CHECK_PERIOD = 1000;

			traceOn = true;
			transactions = new Hashtable();
			cdb = new ComponentDB(iICPath, traceOn);
			lm = InternalLMFactory.getLM(InternalLMFactory.LUM_LM, CHECK_PERIOD, traceOn);
			// The public constructor never creates checkingThread, so on that instance release
			// calls interrupt on a null field if the last transaction is released without a prior
			// request.
			running = false;
			listeners = new ArrayList();
			_catlm = this;
			catlmMade = true;
		}

		///
		///<summary>
		///Launcher makes the license manager itself
		///</summary>
		public static CATLM Make(string iICPath)
		{
			// Locks on the type so two callers cannot both see catlmMade false and build two
			// managers.
			lock (typeof(CATLM))
			{
				if (!catlmMade)
				{
					catlmMade = true;
					_catlm = new CATLM(iICPath, true);
				}
				return _catlm;
			}
		}

		///<summary>
		///Initializes the license manager
		///</summary>
		public virtual void  initialize()
		{
			// Only the low level manager's license array seeds the component database, so lm.init
			// must run before cdb.init.
			lock (this)
			{
				if (!inited)
				{
					inited = true;
					lm.init();
					int[] lics = lm.getLicenseArray();
					cdb.init(lics);
				}
			}
		}

		/// <summary>
		/// Returns the period between periodic license checks by the server</summary>
		public virtual int getHeartbeat()
		{
			return CHECK_PERIOD;
		}
		/// <summary>
		/// Adds a license listener that is to be notified when the license manager
		/// detects a license problem.</summary>
		public virtual void addLicenseListener(com.quavanex.catjsystem.catjsylm.CATLMLicenseListener listener)
		{
			// ArrayList without a lock; adding while another thread iterates the list can throw.
			listeners.Add(listener);
		}

		/// <summary>
		/// Removes a license listener</summary>
		public virtual void removeLicenseListener(com.quavanex.catjsystem.catjsylm.CATLMLicenseListener listener)
		{
			listeners.Remove(listener);
		}

		/// <summary> 
		/// Displays the licensing database information.
		/// </summary>
		public virtual void dump(int objectType)
		{
			cdb.dump(objectType);
		}


		/// <summary> 
		/// Returns an array of CATLMProduct objects known by the component database
		/// </summary>
		public virtual com.quavanex.catjsystem.catjsylm.CATLMProduct[] getProductArray()
		{
			return cdb.getProductArray();
		}
		
		
		
		///<summary>
		/// Creates a license context.
		/// <para>A context can be given an existing transaction.</para>
		///<para> Then releasing This context will release ALL the licenses conttained in the 
		/// context.</para>
		/// </summary>
		public virtual CATLMContext openContext()
		{
			// Each call gives a new context with its own id; the manager keeps no list of
			// contexts.
			return CATLMContext.Make();
		}


		///<summary>
		/// Releases all the licenses contained in the given context.</summary>
		public virtual void  closeContext(CATLMContext context)
		{
			release(context);
		}




		///<summary>
		/// Internal Request</summary>
		public virtual CATLMTransaction request(CATLMContext context, string productName)
		{

			return request(context, productName, false, null);
		}

		///<summary>
		/// Called by client to get a license.
		///<para>This may throw a CATLMException if the license for the specified product
		/// cannot be obtained.</para></summary>
		/// <returns>
		/// Transaction</returns>
		/// <param name="context">
		/// license context</param>
		/// <param name="productName">
		/// product name</param>
		/// <param name="manCheck">
		/// true or false, for manual or automatic check</param>
		/// <param name="listener">
		/// listener type (if it has not null value</param>
		public virtual CATLMTransaction request(CATLMContext context, string productName, bool manCheck, com.quavanex.catjsystem.catjsylm.CATLMLicenseListener listener)
		{
			// Order matters: an unknown name throws before any license is taken, and a failing
			// lm.request throws before the context or the table is changed.
			traceln("Requesting " + productName);

			com.quavanex.catjsystem.catjsylm.CATLMProduct product = cdb.getProduct(productName);
			if (product == null)
				throw new com.quavanex.catjsystem.catjsylm.CATLMException("No such product " + productName);

			// request for lm
			int tran = lm.request(product.getID());

			// make transaction
			CATLMTransaction trans = new CATLMTransaction(product, tran, manCheck, listener);
			// The transaction goes into both the context and the manager table; release removes it
			// from both, and a mismatch makes release throw.
			context.addTransaction(trans);

			lock (transactions)
			{
				// Keyed by the transaction object itself, so lookups use reference identity.
				transactions[trans] = trans;
			}

			// Read and written outside any lock shared with release, so a request racing the last
			// release may not restart the thread.
			if (!running)
			{
				running = true;
				traceln("Start checking");
				checkingThread = new java.lang.Thread(this);
				checkingThread.start();
			}

			return trans;
		}


		///<summary>
		/// The checking thread: while licenses are held, every period asks the low level manager
		/// whether each automatically checked transaction still holds its license, and tells the
		/// transaction's listener and the license listeners of each one that does not.</summary>
		public override void  run()
		{
			while (running)
			{
				try
				{
					java.lang.Thread.sleep(CHECK_PERIOD);
				}
				catch (System.Exception)
				{
					// interrupted by the last release
				}
				if (!running)
					break;
				iterationCount++;
				ArrayList held;
				lock (transactions)
				{
					held = new ArrayList(transactions.Keys);
				}
				foreach (CATLMTransaction tran in held)
				{
					if (tran.manualCheck)
						continue;
					try
					{
						lm.check(tran.id);
					}
					catch (CATLMException e)
					{
						traceln("Check failed for " + tran + ": " + e.Message);
						CATLMLicenseEvent evt = new CATLMLicenseEvent(tran);
						if (tran.listener != null)
							tran.listener.checkFailed(evt);
						ArrayList toTell;
						lock (listeners)
						{
							toTell = new ArrayList(listeners);
						}
						foreach (CATLMLicenseListener listener in toTell)
							listener.checkFailed(evt);
					}
				}
			}
			traceln("Stop checking");
		}

		///<summary>
		/// called by client to check that all licenses are ok.
		/// <para>Throws CATLMException if some licenses are not held anymore.</para></summary>
		public virtual void  check(CATLMTransaction tran)
		{
			lock (transactions)
			{
				// Only refreshes the timestamp; this method does not ask the low level manager
				// whether the license still holds.
				if (transactions[tran] == null)
					throw new com.quavanex.catjsystem.catjsylm.CATLMException("No such transaction " + tran);
				tran.setTimestamp();
			}
		}



		///<summary>
		/// Called by client to check that all the licenses contained in the context are ok.
		/// <para>Throws CATLMException otherwise.</para></summary>
		public virtual void  check(CATLMContext context)
		{
			// Unlike check(tran), this does not look up the manager table, so transactions already
			// released elsewhere still get a new timestamp.
			int count = context.getTransactionCount();
			for (int i = 0; i < count; i++)
				context.getTransaction(i).setTimestamp();
		}




		///<summary>
		/// Released the given transaction in the given context.</summary>
		public virtual void  release(CATLMContext context, CATLMTransaction tran)
		{

			CATLM theCATLM = this;
			// Read without the transactions lock, unlike check.
			if (transactions[tran] == null)
				throw new CATLMException("No such transaction " + tran);
			if (!context.findTransaction(tran))
				throw new CATLMException("Transaction " + tran + " not part of context");
			// Released from the manager before it leaves the context; if lm.release throws, the
			// context still lists the transaction.
			theCATLM.release(tran);
			context.removeTransaction(tran);
		}




		///<summary>
		/// release all transactions contained in the context.</summary>
		public virtual void  release(CATLMContext context)
		{
			lock (this)
			{
				CATLM CATLMRef = this;
				int count = context.getTransactionCount();
				// Walks backwards because each step removes the current entry; a forward walk
				// would skip every other transaction.
				for (int i = count - 1; i >= 0; i--)
				{
					CATLMTransaction tran = context.getTransaction(i);
					CATLMRef.release(tran);
					context.removeTransaction(tran);
				}
			}
		}

		/// <summary>
		/// Releases the given transaction.</summary>
		private void release(CATLMTransaction tran)
		{
			lock (this)
			{
				// A transaction released twice throws on the second call, so callers must not
				// release the same transaction through both release overloads.
				if (transactions.Contains(tran))
				{
					lm.release(tran.id);
					transactions.Remove(tran);

					if (transactions.Count == 0)
					{
						running = false;
						// Wakes the checking thread so it can see running is false.
						checkingThread.interrupt();
					}
				}
				else
					throw new CATLMException("Transaction " + tran + " not found");
			}
		}
		
		
		/// <summary> 
		/// Indicates whether the given context authorizes the given product  <br>
		/// A context authorizes a product if one of its transation authorizes 
		/// the product by symetrical requirement.<br>
		/// 3DPLM licence is hardcoded.
		/// </summary>
		public virtual bool isProductAuthorized(CATLMContext context, string product)
		{

			// A context that holds a transaction authorizing this hard-coded product passes every
			// product, framework, option and workbench query below; the same lookup is repeated in
			// each is...Authorized method.
			CATLMProduct p3DPLM = cdb.getProduct("InternalDS.prd");
			if (p3DPLM != null && context.getTransactionCount() != 0)
				if (p3DPLM.isAuthorizedBy(context))
					return true;


			CATLMProduct bench = cdb.getProduct(product);
			// An empty context is refused even if the name is known.
			if (bench == null || context.getTransactionCount() == 0)
				return false;

			return bench.isAuthorizedBy(context);
		}


		/// <summary> 
		/// Indicates whether the given context restricts to the given framework at the given level.
		/// <br>
		/// A context restricts to a framework at the given level if one
		/// of its transactions authorizes the framework at a level greater or equal than  
		/// the required level.<br>
		/// 3DPLM licence is hardcoded.
		/// </summary>
		public virtual bool isFrameworkAuthorized(CATLMContext context, string framework, int level)
		{

			CATLMProduct p3DPLM = cdb.getProduct("InternalDS.prd");
			if (p3DPLM != null && context.getTransactionCount() != 0)
				if (p3DPLM.isAuthorizedBy(context))
					return true;


			// Level checks follow Framework.isAuthorizedBy; levels outside 0..5 return false.
			Framework f = cdb.getFramework(framework);
			if (f == null || context.getTransactionCount() == 0)
				return false;

			return f.isAuthorizedBy(context, level);
		}


		/// <summary> 
		/// Indicates whether the given context gives access to the given option
		/// <para>
		/// A context gives access to an option if one of its transaction allows the
		/// option by symetrical requirement.</para>	
		/// 3DPLM licence is hardcoded.
		/// </summary>
		public virtual bool isOptionAuthorized(CATLMContext context, string option)
		{

			CATLMProduct p3DPLM = cdb.getProduct("InternalDS.prd");
			if (p3DPLM != null && context.getTransactionCount() != 0)
				if (p3DPLM.isAuthorizedBy(context))
					return true;

			Option opt = cdb.getOption(option);
			if (opt == null || context.getTransactionCount() == 0)
				return false;

			return opt.isAuthorizedBy(context);
		}



		/// <summary> 
		/// Indicates whether the given context gives access to the given workbench.
		/// <br>
		/// A context gives access to a workbench if one of its transactions allows the
		/// workbench by symetrical requirement.<br>
		/// 3DPLM licence is hardcoded
		/// </summary>
		public virtual bool isWorkbenchAllowed(CATLMContext context, string workbench)
		{

			CATLMProduct p3DPLM = cdb.getProduct("InternalDS.prd");
			if (p3DPLM != null && context.getTransactionCount() != 0)
				if (p3DPLM.isAuthorizedBy(context))
					return true;

			CATLMProduct bench = cdb.getProduct(workbench);
			if (bench == null || context.getTransactionCount() == 0)
				return false;

			return bench.isAuthorizedBy(context);
		}


		/// <summary>
		/// Trace function, prints the message to the standard output.</summary>
		/// <param name="msg">
		/// string</param>
		public static void  traceln(string msg)
		{
			System.Console.Out.WriteLine(msg);
		}


		private long getTimestamp()
		{
			// Seconds since 1970-01-01 UTC: 621355968000000000 is the tick count of that moment
			// and 10000000 ticks make a second.
			return (DateTime.UtcNow.Ticks - 621355968000000000) / 10000000;	
		}


	}
}
