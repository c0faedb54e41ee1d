/*
 * Models a structure type whose fields are empty until setFields stores them in a sorted set and
 * points each field back to the structure. Its direct types are its fields' types, and its CAA
 * level is fixed at construction; Model checks each field's level against it.
 */
using System;
using global::java.util;
using com.quavanex.catjwsinfra.catjwsitools.model;
using javax.xml.@namespace;
using com.quavanex.catjwsinfra.catjwsitools.model.traversal;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl
{
		/**
	* @see IStructureType
	* @see Base
    */
	public class StructureType : TypeBase, IStructureType
	{
		public Set _fields;
		public int _caaLevel;

		public StructureType(QName name, String documentation, List additionalDocumentation, int caaLevel): base(name, documentation, additionalDocumentation)
		{
			_fields = global::java.util.Collections.EMPTY_SET;
			_caaLevel = caaLevel;
		}

		public virtual List getFields()
		{
			return new ArrayList(_fields);
		}

		public virtual void setFields(List fields)
		{
			// Fields that compare equal under their natural ordering are kept only once in the
			// TreeSet, but every listed field still gets the back-pointer.
			_fields = new TreeSet(fields);
			for (int i = 0, size = fields.size(); i < size; i++)
			{
				Field field = (Field)fields.get(i);
				field._struct = this;
			}
		} /* setFields */

		public override Set getDirectTypes()
		{
			Set types = new HashSet();
			// A type used by several fields appears only once.
			Iterator j = _fields.iterator();
			while (j.hasNext())
			{
				Field field = (Field)j.next();
				types.add(field.getType());
			}
			return types;
		} /* getDirectTypes */

        public override void acceptVisitor(IVisitor visitor)
        {
			visitor.visitStructureType(this);
		}

        public override int getCaaLevel()
        {
            return _caaLevel;
        }
	}
}
