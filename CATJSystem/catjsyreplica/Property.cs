// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica, the replica object model), used by
// (011 v2 interface, 014 ReplicaMigration, 019 IPDReplica/IPDInstance, 027, 044).
namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>A named group of meta-data fields attached to an <see cref="Element"/> (e.g. "GeneralProperties").</summary>
	public class Property
	{
		private readonly string _name;
		private readonly java.util.Vector _fields = new java.util.Vector();

		public Property(string iName)
		{
			_name = iName;
		}

		public virtual string getPropertyName()
		{
			return _name;
		}

		public virtual void addField(PropertyField iField)
		{
			_fields.addElement(iField);
		}

		public virtual PropertyField[] getPropertyFields()
		{
			PropertyField[] fields = new PropertyField[_fields.size()];
			_fields.copyInto(fields);
			return fields;
		}
	}
}
