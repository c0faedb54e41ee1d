// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica, the replica object model), used by
// (011 v2 interface, 014 ReplicaMigration, 019 IPDReplica/IPDInstance, 027, 044).
namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>The instances of a <see cref="ClassDef"/>, in the order they were created.</summary>
	public class InstanceSet
	{
		private readonly java.util.Vector _items = new java.util.Vector();

		public virtual int getCount()
		{
			return _items.size();
		}

		public virtual Instance getItem(int iIndex)
		{
			return (Instance)_items.elementAt(iIndex);
		}

		public virtual void remove(Instance iInstance)
		{
			_items.removeElement(iInstance);
		}

		internal void add(Instance iInstance)
		{
			_items.addElement(iInstance);
		}
	}
}
