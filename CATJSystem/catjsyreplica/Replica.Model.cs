// helper-issue14: part of the maker's framework (com.quavanex.catjsystem.catjsyreplica, the replica object model), written from
// its callers (011 v2 interface, 014 ReplicaMigration, 019 IPDReplica/IPDInstance, 027, 044).
namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>The object model half of the replica: a named set of classes with their attributes and instances.</summary>
	public partial class Replica
	{
		private string _modelName;
		private readonly ClassDefSet _classes = new ClassDefSet();

		public Replica(string iName)
		{
			_modelName = iName;
		}

		public virtual ClassDefSet getClasses()
		{
			return _classes;
		}

		public virtual ClassDef createClassDef(string iName)
		{
			return createClassDef(iName, null);
		}

		/// <summary>Creates a class that extends iExtended (null: a plain class).</summary>
		public virtual ClassDef createClassDef(string iName, ClassDef iExtended)
		{
			ClassDef classDef = new ClassDef(iName, iExtended);
			_classes.add(classDef);
			return classDef;
		}
	}
}
