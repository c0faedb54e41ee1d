using com.quavanex.catjsystem;
namespace com.quavanex.catjwsinfra.catjwsipool
{
	/// <summary> A Pool Manager manages a set of Pools.
	/// A client gets a PoolManager object from {@link #getInstance} method.
	/// 
	/// <p>
	/// For inactive PooledObjects clean-up, the manager registers itself as an
	/// CATIAlarmListener every 30 seconds.
	/// 
	/// </summary>
	public class PoolManager : CATIAlarmListener
	{
		/// <summary> Vector _poolList: the pools of the manager.
		/// 
		/// </summary>
		private java.util.Vector _poolList;
		
		/// <summary> int _cleanupInterval: the time interval between
		/// POOL's cleanup.
		/// 
		/// </summary>
		private int _cleanupInterval;
		
		/// <summary> PoolManager _instance: current object
		/// 
		/// </summary>
		private static PoolManager _instance;
		
		/// <summary> Create a Pool Manager.
		/// Register the current CATIAlarmListener to the CATAlarmManager.
		/// The method is declared private to prevent instantiation.
		/// </summary>
		private PoolManager()
		{
			_poolList = new java.util.Vector();
			// Cleanup interval in milliseconds: 30000 means each pool is trimmed every 30 seconds.
			_cleanupInterval = 30000;
			CATAlarmManager.getInstance().create(_cleanupInterval, this);
		}
		
		/// <summary> Returns the PoolManager.
		/// 
		/// </summary>
		/// <returns>    the PoolManager
		/// </returns>
		public static PoolManager getInstance()
		{
			// The instance is created lazily and the check is not locked, so the first call should
			// not race with another thread.
			if (_instance == null)
				_instance = new PoolManager();
			return _instance;
		}
		
		/// <summary> Create a Pool with its minimal size and object factory.
		/// 
		/// </summary>
		/// <param name="iMinSize">    minimal size of the pool
		/// </param>
		/// <param name="iFactory">  factory in charge of object used
		/// </param>
		/// <returns>    a new created Pool
		/// 
		/// </returns>
		public virtual Pool createPool(int iMinSize, com.quavanex.catjwsinfra.catjwsipool.PooledObjectFactory iFactory)
		{
			com.quavanex.catjwsinfra.catjwsipool.Pool pool = new com.quavanex.catjwsinfra.catjwsipool.Pool(iMinSize, iFactory);
			
			lock (_poolList)
			{
				_poolList.addElement(pool);
			}
			return pool;
		}
		
		/// <summary> CATIAlarmListener implementation.
		/// 
		/// </summary>
		public virtual void  alarm()
		{
			//  To remove unused objects of each registered Pool
			lock (_poolList)
			{
				// The pool list stays locked while every pool is cleaned, so createPool waits
				// until the whole pass is finished.
				for (java.util.Enumeration e = _poolList.elements(); e.hasMoreElements(); )
				{
					((Pool) e.nextElement()).cleanPool();
				}
			}
			
			// The alarm fires once per registration, so the manager registers again after each
			// cleanup to keep the periodic schedule.
			CATAlarmManager.getInstance().create(_cleanupInterval, this);
		}
	}
}
