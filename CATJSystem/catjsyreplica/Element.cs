// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica, the replica object model), used by
// (011 v2 interface, 014 ReplicaMigration, 019 IPDReplica/IPDInstance, 027, 044).
namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>A named item of the replica model (class or attribute) that can carry properties.</summary>
	public abstract class Element
	{
		private string _name;
		private readonly java.util.Vector _properties = new java.util.Vector();

		protected Element(string iName)
		{
			_name = iName;
		}

		public virtual string getName()
		{
			return _name;
		}

		public virtual void setName(string iName)
		{
			_name = iName;
		}

		public virtual void addProperty(Property iProperty)
		{
			_properties.addElement(iProperty);
		}

		/// <summary>The properties in the order they were added.</summary>
		public virtual Property[] getProperties()
		{
			Property[] properties = new Property[_properties.size()];
			_properties.copyInto(properties);
			return properties;
		}
	}
}
