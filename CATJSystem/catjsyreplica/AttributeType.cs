// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica, the replica object model), used by
// (011 v2 interface, 014 ReplicaMigration, 019 IPDReplica/IPDInstance, 027, 044).
namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>
	/// Type of an <see cref="AttributeDef"/>: one shared object per type, with its name and its XML schema
	/// type (without the xs: prefix), found back from that schema type by getAttributeTypeFromXsd.
	/// </summary>
	public class AttributeType
	{
		private static readonly java.util.Hashtable _byXsd = new java.util.Hashtable();

		public static readonly AttributeType Integer = new AttributeType("Integer", "int");
		public static readonly AttributeType Double = new AttributeType("Double", "double");
		public static readonly AttributeType String = new AttributeType("String", "string");
		public static readonly AttributeType Date = new AttributeType("Date", "dateTime");
		public static readonly AttributeType Boolean = new AttributeType("Boolean", "boolean");
		public static readonly AttributeType Binary = new AttributeType("Binary", "base64Binary");
		public static readonly AttributeType Relationship = new AttributeType("Relationship", "IDREF");
		public static readonly AttributeType Short = new AttributeType("Short", "short");
		public static readonly AttributeType Long = new AttributeType("Long", "long");
		public static readonly AttributeType Float = new AttributeType("Float", "float");

		private readonly string _name;
		private readonly string _xsd;

		private AttributeType(string iName, string iXsd)
		{
			_name = iName;
			_xsd = iXsd;
			_byXsd.put(iXsd, this);
		}

		public virtual string getName()
		{
			return _name;
		}

		public virtual string getXsdType()
		{
			return _xsd;
		}

		/// <summary>The type for a schema type name without prefix ("string"), or null when there is none.</summary>
		public static AttributeType getAttributeTypeFromXsd(string iXsd)
		{
			return (AttributeType)_byXsd.get(iXsd);
		}

		public override string ToString()
		{
			return _name;
		}
	}
}
