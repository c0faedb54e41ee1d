// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica, the replica object model), used by
// (011 v2 interface, 014 ReplicaMigration, 019 IPDReplica/IPDInstance, 027, 044).
namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>
	/// A class of a <see cref="Replica"/>: its attributes and its instances. A class made with an extended
	/// class is an extension: its instances hold the extension attributes of an instance of the extended
	/// class and are related to it (see <see cref="Instance.getRelatedInstances"/>).
	/// </summary>
	public class ClassDef : Element
	{
		private readonly AttributeDefList _attributes = new AttributeDefList();
		private readonly InstanceSet _instances = new InstanceSet();
		private readonly ClassDef _extended;

		internal ClassDef(string iName, ClassDef iExtended) : base(iName)
		{
			_extended = iExtended;
		}

		public virtual AttributeDefList getAttributes()
		{
			return _attributes;
		}

		public virtual InstanceSet getInstances()
		{
			return _instances;
		}

		public virtual bool isAnExtension()
		{
			return _extended != null;
		}

		public virtual ClassDef getExtendedClassDef()
		{
			return _extended;
		}

		public virtual Instance createInstance()
		{
			Instance instance = new Instance(this, null);
			_instances.add(instance);
			return instance;
		}

		/// <summary>Creates an instance of this class joined to the group of iRelated (an instance of a class this one extends or that extends it).</summary>
		public virtual Instance createInstance(Instance iRelated)
		{
			Instance instance = new Instance(this, iRelated);
			_instances.add(instance);
			return instance;
		}
	}
}
