/*
 * Represents a named interface whose methods are kept in a sorted set, with each method pointing
 * back to it; the owning Model fills _model after construction. Method names must be unique, so
 * overloading is rejected. Equality uses the name and the method list, and the type queries take
 * the union of every method's results.
 */
using System;
using global::java.util;
using javax.xml.@namespace;
using com.quavanex.catjwsinfra.catjwsitools.frontend;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.catjwsitools.model.traversal;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl
{
	/**
	* @see IInterface
	* @see Base
	*/
	public class Interface : Base, IInterface

	{
		public IModel _model;
		public Set _methods;
		/// <summary>
		/// Fixed at construction; Model requires every method's level to be at least this value.
		/// </summary>
		public int _caaLevel;

		public Interface(QName name, String documentation, List additionalDocumentation, List methods, int caaLevel): base(name, documentation, additionalDocumentation)
		{
			if (name == null)
				throw new global::java.lang.NullPointerException("Null interface name");
			_caaLevel = caaLevel;
			// A TreeSet with no comparator orders methods by their natural ordering, so getMethods
			// follows that order rather than input order.
			_methods = new TreeSet();
			if (methods != null)
			{
				Set names = new HashSet();
				for (int i = 0, size = methods.size(); i < size; i++)
				{
					Method method = (Method)methods.get(i);
					method._interface = this;
					QName qName = method.getName();
					// Only names are compared, so two methods sharing a QName fail here even when
					// their parameters differ.
					if (names.contains(qName))
					{
						throw new FrontendException("Method overloading is not supported " + qName);
					}
					else
					{
						names.add(qName);
						_methods.add(method);
					}
				}
			}
		}

		public override bool Equals(Object o)
		{
			if (o is Interface)
			{
				Interface i = (Interface)o;
				return _name.Equals(i.getName()) && getMethods().Equals(i.getMethods());
			}
			return false;
		}

		public override int GetHashCode()
		{
			return _name.GetHashCode() ^ _methods.GetHashCode();
		}

		public override String ToString()
		{
			return _name.ToString();
		}

		/**
		* Returns the interface model owning this interface
		*
		* @return the model responsible for this interface
		*
		* @see IModel
		* @see Model
		*/
		public virtual IModel getModel()
		{
			return _model;
		} /* getModel */

		/**
		* Returns methods owned by this interface
		*
		* @return the list of methods of this interface.
		*
		* @see Method
		* @see IMethod
		*/
		public virtual List getMethods()
		{
			// A fresh copy, so callers cannot add or remove this interface's methods through it.
			return new ArrayList(_methods);
		} /* getMethods */

		public override Set getTypes()
		{
			Set types = new HashSet();
			Iterator i = _methods.iterator();
			while (i.hasNext())
			{
				IMethod method = (IMethod)i.next();
				// The HashSet keeps a type used by several methods only once.
				MainUtils.addAll(types, method.getTypes());
			}
			return types;
		} /* getTypes */

		public override Set getDirectTypes()
		{
			Set types = new HashSet();
			Iterator i = _methods.iterator();
			while (i.hasNext())
			{
				IMethod method = (IMethod)i.next();
				MainUtils.addAll(types, method.getDirectTypes());
			}
			return types;
		} /* getDirectTypes */

		public override void acceptVisitor(IVisitor visitor)
        {
			visitor.visitInterface(this);
		}
 
        public override int getCaaLevel()
		{
			return _caaLevel;
		} /* getCaaLevel */
	}
}
