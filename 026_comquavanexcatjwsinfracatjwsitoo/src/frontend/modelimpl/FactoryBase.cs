/*
 * Factory that builds the concrete model elements. Each create method passes its arguments
 * straight to the constructor of Model, Interface, Method, Parameter or Field and returns the new
 * object through its interface type. Because the methods are virtual, a subclass can substitute
 * its own implementation for any element kind while inheriting the rest.
 */
namespace com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl
{
	using javax.xml.@namespace;
	using com.quavanex.catjwsinfra.catjwsitools.frontend;
	using com.quavanex.catjwsinfra.catjwsitools.model;
    using global::java.util;

    public abstract class FactoryBase : IFactory
	{
		public FactoryBase()
		{
		}
		public virtual IModel createModel(QName name, string documentation, List additionalDocumentation, Set interfaces)
		{
			return new Model(name, documentation, additionalDocumentation, interfaces);
		}
		public virtual IInterface createInterface(QName name, string documentation, List additionalDocumentation, List methods, int caaLevel)
		{
			return new Interface(name, documentation, additionalDocumentation, methods, caaLevel);
		}
		public virtual IMethod createMethod(QName methodName, string documentation, List additionalDocumentation, List parameters, IParameter returnParameter, string soapAction, IMethod.Style style)
		{
			return new Method(methodName, documentation, additionalDocumentation, parameters, returnParameter, soapAction, style);
		}
		public virtual IParameter createParameter(IType type, string documentation, List additionalDocumentation, QName paramName, Set directions)
		{
			return new Parameter(type, documentation, additionalDocumentation, paramName, directions);
		}
		/// <summary>
		/// The given type must be a TypeBase, since the Field constructor registers the field as
		/// one of its referents.
		/// </summary>
		public virtual IField createField(QName fieldName, string documentation, List additionalDocumentation, IType type)
		{
			return new Field(fieldName, documentation, additionalDocumentation, type);
		}

		/// <summary>
		/// Calls ObjectImpl.clone on this instance and then returns the base shallow copy.
		/// </summary>
		[com.ms.vjsharp.cor.JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		public virtual object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
	}
}
