/*
 * Root of the model: it takes a set of interfaces, points each one back to itself, and checks the
 * CAA transitive closure before construction ends. A method whose level is below its interface's,
 * or a field whose level is below its structure's, makes the constructor throw FrontendException.
 * Type queries and getCaaLevel combine the results of every interface.
 */
using System;
using javax.xml.@namespace;
using global::java.util;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.catjwsitools.model.traversal;

namespace com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl
{
	public class Model : Base,IModel
	{
		public Set _interfaces;
		public Set _exceptions;

		public Model(QName name, String documentation, List additionalDocumentation, Set interfaces): base(name, documentation, additionalDocumentation)
		{
			if (name == null)
				throw new global::java.lang.NullPointerException("Null model name");
			// interfaces must be non-null. It is copied so that later changes to the caller's set
			// do not alter the model.
			_interfaces = new HashSet(interfaces);
			_exceptions = new HashSet();
			Iterator i;

			i = interfaces.iterator();

			while (i.hasNext())
			{
				Interface inter = (Interface)i.next();
				inter._model = this;
				int interLevel = inter.getCaaLevel();
				List methods = inter.getMethods();
				for (int j = 0, size = methods.size(); j < size; j++)
				{
					Method method = (Method)methods.get(j);
					int methodLevel = method.getCaaLevel();
					// For example, an interface at level 2 with a method at level 1 is rejected,
					// while a method at or above its interface's level passes.
					if (interLevel > methodLevel)
						throw new FrontendException("CAA transitive closure broken. The method " + method.getName().getLocalPart() + " of interface " + inter.getName() + " uses non-CAA types.");
				}
			}
            // Must run after _interfaces is assigned, because getTypes walks it to gather the
            // types reported by every interface's getTypes.
            i = getTypes().iterator();
 
            while (i.hasNext())
			{
				Object obj = i.next();
				// Only structures have fields to check; other types are skipped.
				if (obj is StructureType)
				{
					StructureType structure = (StructureType)obj;
					int structLevel = structure.getCaaLevel();
					List fields = structure.getFields();
					for (int j = 0, size = fields.size(); j < size; j++)
					{
						Field field = (Field)fields.get(j);
						if (structLevel > field.getCaaLevel())
							throw new FrontendException("CAA transitive closure broken. The field " + field.getName().getLocalPart() + " of structure " + structure.getName()
									+ " is not a CAA type or has not the valid level of exposure.");
					}
				}
			}
		}

		public virtual Set getInterfaces()
		{
			// A copy, so callers cannot change the model's interfaces through it.
			return new HashSet(_interfaces);
		}

		public override Set getTypes()
		{
			Set types = new HashSet();
			Iterator i = _interfaces.iterator();
			while (i.hasNext())
			{
				IModelElement interf = (IModelElement)i.next();
				MainUtils.addAll(types, interf.getTypes());
			}
			return types;
		} /* getTypes */

		public override Set getDirectTypes()
		{
			Set types = new HashSet();
			Iterator i = _interfaces.iterator();
			while (i.hasNext())
			{
				IModelElement interf = (IModelElement)i.next();
				MainUtils.addAll(types, interf.getDirectTypes());
			}
			return types;
		} /* getDirectTypes */

		public override void acceptVisitor(IVisitor visitor)
        {
			visitor.visitModel(this);
		}

        public virtual Set getExceptions()
        {
            return _exceptions;
        }

        public override int getCaaLevel()
		{
			// With no interfaces the result is CAA_L1; otherwise it is the lowest of CAA_L1 and
			// every interface's level.
			int level = IModelElement_Fields.CAA_L1;
			Iterator i = _interfaces.iterator();
			while (i.hasNext())
			{
				Interface interf = (Interface)i.next();
				level = global::java.lang.Math.min(level, interf.getCaaLevel());
			}
			return level;
		}
    }
}
