// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica, the replica object model), used by
// (011 v2 interface, 014 ReplicaMigration, 019 IPDReplica/IPDInstance, 027, 044).
namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>The classes of a <see cref="Replica"/>, in the order they were created.</summary>
	public class ClassDefSet
	{
		private readonly java.util.Vector _items = new java.util.Vector();

		public virtual int getCount()
		{
			return _items.size();
		}

		public virtual ClassDef getItem(int iIndex)
		{
			return (ClassDef)_items.elementAt(iIndex);
		}

		internal void add(ClassDef iClassDef)
		{
			_items.addElement(iClassDef);
		}
	}
}
