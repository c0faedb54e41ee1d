using System;
using System.Collections;

namespace com.quavanex.catjsystem.catjsylm
{
	
	
	/// <summary> 
	/// A container that contains no duplicate elements.<br>
	/// considered as un extended version of ArrayList.
	/// </summary>
	public class IntSet : ArrayList
	{
		/// <summary>
		/// Returns the elements as an array, cached until the set changes.</summary>
		/// <returns>
		/// 'array' var</returns>
		new public virtual object[] ToArray()
		{
			// The cached array is reused until Add or Remove clears it; callers that change the
			// returned array change the cache.
			if (array == null)
			{
				array = new object[Count];
				this.CopyTo(array);
			}
			return array;
		}


		private object[] array;

		/// <summary> 
		/// adds the specified element to this set, performing nothing 
		/// if it already exists in the set.<br>
		/// <strong>Redefined add() for local var 'array'.</strong>
		/// </summary>
		public new virtual bool Add(Object obj)
		{
			// These methods hide ArrayList's with new, so calls through an ArrayList reference
			// bypass the duplicate check and leave the cache stale.
			if (Contains(obj))
				return false;
			array = null;
			base.Add(obj);
			return true;
		}


		/// <summary> 
		/// Removes the specified element from this set, performing nothing if 
		/// it does not exist in the set.<br>
		/// <strong>Redefined remove() for local var 'array'.</strong>
		/// </summary>
		public new virtual bool Remove(Object obj)
		{
			if (Contains(obj))
			{
				base.Remove(obj);
				array = null;
				return true;
			}
			return false;
		}
		public IntSet()
		{
			array = null;
		}
	}
}
