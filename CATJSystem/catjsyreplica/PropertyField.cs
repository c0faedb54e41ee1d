// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica, the replica object model), used by
// (011 v2 interface, 014 ReplicaMigration, 019 IPDReplica/IPDInstance, 027, 044).
namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>One meta-data value of a <see cref="Property"/>: a name, a value type, single or multi-valued (an array).</summary>
	public class PropertyField
	{
		private readonly string _name;
		private readonly ValueType _type;
		private readonly bool _multi;
		private object _value;

		public PropertyField(string iName, ValueType iType, bool iMultiValuated)
		{
			_name = iName;
			_type = iType;
			_multi = iMultiValuated;
		}

		public virtual string getName()
		{
			return _name;
		}

		public virtual ValueType getType()
		{
			return _type;
		}

		public virtual bool isMultiValuated()
		{
			return _multi;
		}

		public virtual object getValue()
		{
			return _value;
		}

		public virtual void setValue(object iValue)
		{
			_value = iValue;
		}
	}
}
