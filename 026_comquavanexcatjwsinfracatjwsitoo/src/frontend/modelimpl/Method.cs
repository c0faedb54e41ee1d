/*
 * Models an interface method with an ordered parameter list, an optional return parameter (null
 * means void), a SOAP action and a style. The constructor sets each parameter's _method
 * back-pointer, rejects duplicate parameter names, and registers the method as a referent of its
 * return type; the owning Interface then sets _interface. getTypes gathers every type reachable
 * from parameters and return, getDirectTypes gathers only their own types, and getCaaLevel takes
 * the lowest level among them.
 */
using System;
using javax.xml.@namespace;
using com.quavanex.catjwsinfra.catjwsitools.model;
using global::java.util;
using com.quavanex.catjwsinfra.catjwsitools.model.traversal;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl
{
	/**
	 * @see IMethod
	 * @see Base
 */
	public class Method : Base, IMethod
	{
		public List _parameters;
		public IParameter _returnParameter;
		public IInterface _interface;
		public String _soapAction;
		public IMethod.Style _style;
		public Set _exceptions;

		public Method(QName methodName,String documentation, List additionalDocumentation, List parameters, IParameter returnParameter, String soapAction, IMethod.Style style): base(methodName, documentation, additionalDocumentation)
		{
			if (methodName == null)
				throw new global::java.lang.NullPointerException("Null method name");
			if (parameters != null)
			{
				Set names = new HashSet(parameters.size());
				for (int i = 0, size = parameters.size(); i < size; i++)
				{
					// Each entry must be a Parameter; the cast fails for any other IParameter
					// implementation.
					Parameter parameter = (Parameter)parameters.get(i);
					parameter._method = this;
					QName qName = parameter.getName();
					if (names.contains(qName))
						throw new FrontendException("Duplicate parameter name " + qName);
					else
						names.add(qName);
				}
			}
			// A copy, so later changes to the caller's list do not affect this method.
			_parameters = new ArrayList(parameters);
			_returnParameter = returnParameter;
			if (_returnParameter != null)
			{
				Parameter p = (Parameter)_returnParameter;
				p._method = this;
				((TypeBase)p.getType()).addReferent(this);
			}
			_soapAction = soapAction;
			_style = style;
		}

		public override bool Equals(Object o)
		{
			if (o is Method)
			{
				Method m = (Method)o;
				// Handled separately so Equals is never called on a null return. Two void methods
				// match when their names and ordered parameter lists are equal.
				if (_returnParameter == null)
					return _name.Equals((m.getName())) && m.getReturnParameter() == null && _parameters.Equals(m.getParameters());
				else
					return _name.Equals((m.getName())) && _returnParameter.Equals(m.getReturnParameter()) && _parameters.Equals(m.getParameters());
			}
			else
				return false;
		}

		public override int GetHashCode()
		{
			// The return parameter is left out, so equal methods still get equal hashes.
			return _name.GetHashCode() ^ _parameters.GetHashCode();
		}

		public override String ToString()
		{
			global::java.lang.StringBuffer s = new global::java.lang.StringBuffer();
			if (_returnParameter != null)
				s.append(_returnParameter.ToString());
			else
				s.append("void");
			s.append(" ");
			s.append(_name);
			s.append("(");
			for (int i = 0, size = _parameters.size(); i < size; i++)
			{
				if (i > 0)
					s.append(", ");
				s.append(_parameters.get(i).ToString());
			}
			s.append(")");
			return s.ToString();
		}

		public virtual List getParameters()
		{
			return new ArrayList(_parameters);
		}

		public virtual IParameter getReturnParameter()
		{
			return _returnParameter;
		}

		public virtual IInterface getInterface()
		{
			return _interface;
		}

		public override Set getTypes()
		{
			Set types = new HashSet();
			for (int i = 0, size = _parameters.size(); i < size; i++)
			{
				IModelElement element = (IModelElement)_parameters.get(i);
				// Parameter.getTypes includes the parameter's own type as well as the types nested
				// in it.
				MainUtils.addAll(types, element.getTypes());
			}
			if (_returnParameter != null)
			{
				IModelElement element = _returnParameter.getType();
				MainUtils.addAll(types, element.getTypes());
				// Adds the return type itself alongside the types nested in it, matching what a
				// parameter contributes.
				types.add(_returnParameter.getType());
			}
			return types;
		} /* getTypes */

		public override Set getDirectTypes()
		{
			Set types = new HashSet();
			for (int i = 0, size = _parameters.size(); i < size; i++)
			{
				IModelElement element = (IModelElement)_parameters.get(i);
				// Adds only each parameter's own type, not the types nested in it.
				MainUtils.addAll(types, element.getDirectTypes());
			}
			if (_returnParameter != null)
			{
				types.add(_returnParameter.getType());
			}
			return types;
		} /* getDirectTypes */

		public override void acceptVisitor(IVisitor visitor)
		{
			visitor.visitMethod(this);
		}

		public virtual String getSoapAction()
		{
			return _soapAction;
		}

		public virtual IMethod.Style getStyle()
		{
			return _style;
		}

		public virtual Set getExceptions()
		{
			return _exceptions;
		}

		public override int getCaaLevel()
		{
			// Starting at CAA_L1 caps the result there; a method with no parameters and no return
			// parameter gets CAA_L1.
			int level = IModelElement_Fields.CAA_L1;
			for (int i = 0, size = _parameters.size(); i < size; i++)
			{
				Parameter p = (Parameter)_parameters.get(i);
				level = global::java.lang.Math.min(level, p.getCaaLevel());
			}
			if (_returnParameter != null)
				level = global::java.lang.Math.min(level, _returnParameter.getCaaLevel());
			return level;
		}
	}
}
