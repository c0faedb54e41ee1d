// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica, the replica object model), used by
// (011 v2 interface, 014 ReplicaMigration, 019 IPDReplica/IPDInstance, 027, 044).
namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>Type of a <see cref="PropertyField"/> value; one shared object per type, compared by reference.</summary>
	public class ValueType
	{
		public static readonly ValueType String = new ValueType("String");
		public static readonly ValueType Boolean = new ValueType("Boolean");
		public static readonly ValueType Integer = new ValueType("Integer");

		private readonly string _name;

		private ValueType(string iName)
		{
			_name = iName;
		}

		public virtual string getName()
		{
			return _name;
		}

		public override string ToString()
		{
			return _name;
		}
	}
}
