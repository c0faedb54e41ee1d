// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica, the replica object model), used by
// (011 v2 interface, 014 ReplicaMigration, 019 IPDReplica/IPDInstance, 027, 044).
namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>The attributes of a <see cref="ClassDef"/>, in order; an instance's values are indexed by position here.</summary>
	public class AttributeDefList
	{
		private readonly java.util.Vector _items = new java.util.Vector();

		public virtual int getCount()
		{
			return _items.size();
		}

		public virtual AttributeDef getItem(int iIndex)
		{
			return (AttributeDef)_items.elementAt(iIndex);
		}

		public virtual void add(AttributeDef iAttributeDef)
		{
			_items.addElement(iAttributeDef);
		}

		public virtual void remove(int iIndex)
		{
			_items.removeElementAt(iIndex);
		}

		public virtual int indexOf(AttributeDef iAttributeDef)
		{
			return _items.indexOf(iAttributeDef);
		}
	}
}
