/*
 * Models a named, typed parameter with a set of directions. It registers itself as a referent of
 * its type when built, and the owning Method later sets _method. Per-direction use, encoding,
 * header flag and namespace are held in public arrays indexed by each direction's int value.
 */
using System;
using global::java.util;
using javax.xml.@namespace;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.catjwsitools.model.traversal;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl
{
	/**
	 * @see IParameter
	 * @see Base
 */
	public class Parameter : Base, IParameter
	{
		public IType _type;
		public IMethod _method;
		public Set _directions;
		public IParameter.Use[] _use;
		public String[] _encoding;
		public bool[] _marshalInHeader;
		public String[] _namespace;

		public Parameter(IType type, String documentation, List additionalDocumentation, QName paramName, Set directions)
            : base(paramName, documentation, additionalDocumentation)
		{
			if (paramName == null)
				throw new global::java.lang.NullPointerException("Null parameter name");
			_type = type;
			_directions = directions;
			((TypeBase)_type).addReferent(this);
		}

		public override bool Equals(System.Object o)
		{
			if (o is Parameter)
			{
				Parameter p = (Parameter)o;
				// _directions must be non-null here, because Equals is called on it.
				return _directions.Equals(p.getDirections()) && _name.Equals(p.getName()) && _type.Equals(p.getType());
			}
			return false;
		}

		public override int GetHashCode()
		{
			// Directions are left out of the hash, so equal parameters still get equal hashes.
			return _name.GetHashCode() ^ _type.GetHashCode();
		}

		/// <summary>
		/// Produces text such as "[d1, d2]type name", listing directions in the set's iteration
		/// order.
		/// </summary>
		public override String ToString()
		{
			global::java.lang.StringBuffer b = new global::java.lang.StringBuffer();
			b.append("[");
			Iterator i = _directions.iterator();
			while (i.hasNext())
			{
				b.append(i.next());
				if (i.hasNext())
					b.append(", ");
			}
			b.append("]");
			b.append(_type.ToString());
			b.append(" ");
			b.append(_name);
			return b.ToString();
		}

		public virtual IType getType()
		{
			return _type;
		}

		public virtual IMethod getMethod()
		{
			return _method;
		}

		public override Set getTypes()
		{
			Set types = new HashSet();
			IModelElement type = _type;
			MainUtils.addAll(types, type.getTypes());
			// Adds the parameter's own type alongside those nested in it; getDirectTypes below
			// keeps only the parameter's own type.
			types.add(_type);
			return types;
		} /* getTypes */

		public override Set getDirectTypes()
		{
			Set types = new HashSet();
			types.add(_type);
			return types;
		} /* getDirectTypes */

		public override void acceptVisitor(IVisitor visitor)
		{
			visitor.visitParameter(this);
		}

		public virtual Set getDirections()
		{
			return _directions;
		}

		public virtual IParameter.Use getUse(IParameter.Direction direction)
		{
			// The array must already be assigned, with a slot for this direction's int value, or
			// the lookup fails.
			return _use[direction.getIntValue()];
		}

		public virtual String getEncoding(IParameter.Direction direction)
		{
			return _encoding[direction.getIntValue()];
		}

		public virtual Boolean marshalInHeader(IParameter.Direction direction)
		{
			return _marshalInHeader[direction.getIntValue()];
		}

		public virtual String getNamespace(IParameter.Direction direction)
		{
			return _namespace[direction.getIntValue()];
		}

		public override int getCaaLevel()
		{
			// Taken directly from the type, so a Method sees the level of its parameter types.
			return _type.getCaaLevel();
		}
	}
}
