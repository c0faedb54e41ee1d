/*
 * Implementation of a named, typed field of a structure. It requires a name and records itself as
 * a referent of its type. Equality and hashing combine name and type. The type set it reports is
 * gathered from its type, and its CAA level is the CAA level of its type.
 */
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl
{
	using javax.xml.@namespace;
	using com.quavanex.catjwsinfra.catjwsitools.frontend;
	using com.quavanex.catjwsinfra.catjwsitools.model;
	using com.quavanex.catjwsinfra.catjwsitools.model.traversal;
    using global::java.lang;
    using global::java.util;

    public class Field : Base, IField
	{
		public IType _type;
		public IStructureType _struct;
		public bool _marshalAsAttribute;
		public Field(QName fieldName, string documentation, List additionalDocumentation, IType type) : base(fieldName, documentation, additionalDocumentation)
		{
			// A null name is rejected early, before Equals and GetHashCode dereference it.
			if (fieldName == null)
			{
				throw new global::java.lang.NullPointerException("Null field name");
			}
			// The type must be a TypeBase, because the constructor registers this field as one of
			// its referents.
			_type = type;
			((TypeBase) _type).addReferent(this);
		}
		public override bool Equals(object o)
		{
			if (o is Field)
			{
				Field f = (Field) o;
				// Two fields are equal when both name and type are equal; documentation and
				// extensions are ignored, and GetHashCode matches by combining the same two
				// values.
				return _name.Equals(f.getName()) && _type.Equals(f.getType());
			}
			return false;
		}
		public override int GetHashCode()
		{
			return _name.GetHashCode() ^ _type.GetHashCode();
		}
		public override string ToString()
		{
			StringBuffer buf = new StringBuffer();
			buf.append(_name);
			buf.append(" (");
			buf.append(_type.ToString());
			buf.append(")");
			return buf.ToString();
		}
		public virtual IType getType()
		{
			return _type;
		}
		public virtual IStructureType getStructure()
		{
			return _struct;
		}
		/// <summary>
		/// Copies the type's own type set into a new HashSet, so changes to the result do not reach
		/// the type.
		/// </summary>
		public override Set getTypes()
		{
			Set allTypes = new HashSet();
			MainUtils.addAll(allTypes, _type.getTypes());
			return allTypes;
		}
		public override Set getDirectTypes()
		{
			return null;
		}
		public override void acceptVisitor(IVisitor visitor)
		{
			visitor.visitField(this);
		}
		public virtual bool marshalAsAttribute()
		{
			return _marshalAsAttribute;
		}
		public override int getCaaLevel()
		{
			return _type.getCaaLevel();
		}
	}
}
