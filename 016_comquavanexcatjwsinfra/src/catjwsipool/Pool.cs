using System;
using com.quavanex.catjsystem;
namespace com.quavanex.catjwsinfra.catjwsipool
{
	public class Pool
	{
		private java.util.Stack _unusedObjects;
		private int _minSize;
		private com.quavanex.catjwsinfra.catjwsipool.PooledObjectFactory _factory;

		/// <summary> A pool keeping at least <code>minSize</code> unused objects once they have been made; an unpooled
		/// service (size -1) keeps none. </summary>
		public Pool(int minSize, com.quavanex.catjwsinfra.catjwsipool.PooledObjectFactory factory)
		{
			_unusedObjects = new java.util.Stack();
			_minSize = System.Math.Max(minSize, 0);
			_factory = factory;
		}

		/// <summary> Takes an unused object, or makes a new one when none is left. </summary>
		public virtual System.Object get()
		{
			lock (_unusedObjects)
			{
				if (!_unusedObjects.isEmpty())
					return _unusedObjects.pop();
			}
			return _factory.createObject();
		}
		/// <summary>
		/// Returns an object to the pool; pushes are serialized on the stack so they do not
		/// interleave with a concurrent cleanPool.
		/// </summary>
		public virtual void  put(System.Object iObject)
		{
			lock (_unusedObjects)
			{
				_unusedObjects.push(iObject);
			}
		}
		
		/// <summary> Removes unused objects until the pool is back to its minimal size.</summary>
		public virtual void  cleanPool()
		{
			// The size is checked again under the lock because another thread may put or take
			// objects between the loop test and the pop; popping only while above the minimum
			// keeps the pool from dropping below it.
			while (_unusedObjects.size() > _minSize)
			{
				int currentSize;
				
				lock (_unusedObjects)
				{
					currentSize = _unusedObjects.size();
					if (currentSize > _minSize)
						_unusedObjects.pop();
				}
			}
		}
	}
}
