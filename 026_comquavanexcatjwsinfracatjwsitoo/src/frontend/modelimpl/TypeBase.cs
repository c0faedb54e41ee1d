/*
 * Base class for type model elements. Two types are equal when their names are equal, and the hash
 * code follows the name. It keeps a set of model elements that refer to this type. getTypes
 * gathers every type reachable from this one through structure fields and array element types.
 * getDirectTypes returns an empty set. Visitors are sent to visitType, and the CAA level is fixed
 * at 1.
 */
using com.ms.vjsharp.cor;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl
{
	[JavaInterfaces( "1;com/quavanex/catjwsinfra/catjwsitools/model/IType;")]
	public class TypeBase : Base, com.quavanex.catjwsinfra.catjwsitools.model.IType
	{
		[JavaFlags(0)]
		public global::java.util.Set _referents;
		public TypeBase(javax.xml.@namespace.QName name):this(name, null, null)
		{
		}
		
		public TypeBase(javax.xml.@namespace.QName name, System.String documentation, global::java.util.List additionalDocumentation):base(name, documentation, additionalDocumentation)
		{
			_referents = new global::java.util.HashSet();
			_referents = new global::java.util.HashSet();
		}
		
		/// <summary>
		/// Any two TypeBase instances with equal QNames are equal, even if they are different
		/// subclasses, so hash sets keep only one type per name.
		/// </summary>
		public override bool Equals(System.Object o)
		{
			if (o is TypeBase)
			{
				TypeBase that = (TypeBase) o;
				return getName().Equals(that.getName());
			}
			return false;
		}
		
		public override int GetHashCode()
		{
			return getName().GetHashCode();
		}
		
		public override System.String ToString()
		{
			return _name.ToString();
		}
		
		public virtual global::java.util.Set getReferents()
		{
			return _referents;
		}
		
		/// <summary>
		/// A null referent is passed to assert_ as false. The HashSet ignores a referent that is
		/// equal to one already added.
		/// </summary>
		public virtual void  addReferent(com.quavanex.catjwsinfra.catjwsitools.model.IModelElement referent)
		{
			MainUtils.assert_(referent != null);
			_referents.add(referent);
		}
		
		public override global::java.util.Set getTypes()
		{
			global::java.util.Set result = new global::java.util.HashSet();
			global::java.util.List todo = new global::java.util.ArrayList();
			todo.add(this);
			while (todo.size() > 0)
			{
				com.quavanex.catjwsinfra.catjwsitools.model.IType type = (com.quavanex.catjwsinfra.catjwsitools.model.IType) todo.remove(todo.size() - 1);
				if (type is StructureType)
				{
					StructureType stype = (StructureType) type;
					for (global::java.util.Iterator it = stype._fields.iterator(); it.hasNext(); )
					{
						Field field = (Field) it.next();
						if (!field._type.Equals(this) && !result.contains(field._type))
						{
							result.add(field._type);
							todo.add(field._type);
						}
					}
				}
				else if (type is ArrayType)
				{
					ArrayType atype = (ArrayType) type;
					if (!atype._elementType.Equals(this) && !result.contains(atype._elementType))
					{
						result.add(atype._elementType);
						todo.add(atype._elementType);
					}
				}
			}
			return result;
		}
		
		public override global::java.util.Set getDirectTypes()
		{
			return new global::java.util.HashSet();
		}
		
		[JavaThrownExceptions( "1;com/quavanex/catjwsinfra/catjwsitools/frontend/CompilerException;")]
		public override void  acceptVisitor(com.quavanex.catjwsinfra.catjwsitools.model.traversal.IVisitor visitor)
		{
			visitor.visitType(this);
		}
		
		/// <summary>
		/// Every TypeBase reports level 1 unless a subclass overrides this.
		/// </summary>
		public override int getCaaLevel()
		{
			return 1;
		}
	}
}
