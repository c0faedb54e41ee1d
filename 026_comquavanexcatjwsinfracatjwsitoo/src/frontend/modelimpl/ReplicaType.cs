/*
 * Names a replica type by QName. The untyped name has no schema or schema type; any other name
 * yields a schema from its namespace URI and a schema type from its local part. Equality treats a
 * null schema or schema type on either side as matching anything. The Replica object is attached
 * later through setReplica.
 */
using System;
using com.quavanex.catjwsinfra.catjwsitools.model;
using javax.xml.@namespace;
using com.quavanex.catjsystem.catjsyreplica;
using com.quavanex.catjwsinfra.catjwsitools.model.traversal;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl
{
	public class ReplicaType : TypeBase, IReplicaType
	{
		private Replica _replica;

		public override bool Equals(System.Object o)
		{
			if (o is ReplicaType)
			{
				ReplicaType type = (ReplicaType)o;
				String schema = getSchema();
				String otherSchema = type.getSchema();
				String schemaType = getSchemaType();
				String otherSchemaType = type.getSchemaType();
				// Returns false only when both sides have a value and the values differ; for
				// example, the untyped type equals every ReplicaType.
				if (schema != null && otherSchema != null && schema.Equals(otherSchema) == false)
					return false;
				if (schemaType != null && otherSchemaType != null && schemaType.Equals(otherSchemaType) == false)
					return false;
				return true;
			}
			return false;
		}

		/// <summary>
		/// Every ReplicaType has the untyped name's hash, since the untyped replica equals each of
		/// them.
		/// </summary>
		public override int GetHashCode()
		{
			return IReplicaType_Fields.UNTYPED_QNAME.GetHashCode();
		}

		public ReplicaType(QName name, String documentation, global::java.util.List additionalDocumentation) :
			base(name, documentation, additionalDocumentation)
		{
		}

		public virtual String getSchema()
		{
			// Skips the fixed URN prefix and one separator character. The namespace must be at
			// least that long, or Substring throws.
			return _name.Equals(IReplicaType_Fields.UNTYPED_QNAME) ? null : _name.getNamespaceURI().Substring(
									"urn:com:quavanex:plmdataset".Length + 1);
		}

		public virtual String getSchemaType()
		{
			return _name.Equals(IReplicaType_Fields.UNTYPED_QNAME) ? null : _name.getLocalPart();
		}

		public override void acceptVisitor(IVisitor visitor)
		{
			visitor.visitReplicaType(this);
		}

		public override int getCaaLevel()
		{
			// The untyped name gives -1; any other name gives 1.
			return getSchemaType() == null ? -1 : 1;
		}

		public virtual void setReplica(Replica replica)
		{
			_replica = replica;
		}

		public virtual Replica getReplica()
		{
			return _replica;
		}
	}
}
