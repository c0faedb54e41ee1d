using System;
using QName = javax.xml.@namespace.QName;
namespace com.quavanex.catjwsinfra.catjwsitools.frontend
{
	
	/// <summary> Factory interface.</summary>
	public interface IFactory
	{
		
		/// <summary> Creates an IModel instance.
		/// 
		/// </summary>
		/// <param name="name">the model name
		/// </param>
		/// <param name="documentation">the javadoc documentation
		/// </param>
		/// <param name="additionalDocumentation">the caadoc documentation
		/// </param>
		/// <param name="interfaces">the set of interfaces defined by the model
		/// 
		/// </param>
		/// <returns> the model instance
		/// </returns>
		/// <exception cref="FrontendException">if a consistency error has been found during the generation</exception>
		com.quavanex.catjwsinfra.catjwsitools.model.IModel createModel(QName name, System.String documentation, global::java.util.List additionalDocumentation, global::java.util.Set interfaces);

        /// <summary> Creates an IInterface instance.
        /// 
        /// </summary>
        /// <param name="name">the interface name
        /// </param>
        /// <param name="documentation">the javadoc documentation
        /// </param>
        /// <param name="additionalDocumentation">the caadoc documentation
        /// </param>
        /// <param name="methods">the set of methods of the interface
        /// 
        /// </param>
        /// <returns> the interface instance
        /// </returns>
        /// <exception cref="FrontendException">if a consistency error has been found during the generation</exception>
		com.quavanex.catjwsinfra.catjwsitools.model.IInterface createInterface(QName name, System.String documentation, global::java.util.List additionalDocumentation, global::java.util.List methods, int caaLevel);

		/// <summary> Creates an IMethod instance.
		/// 
		/// </summary>
		/// <param name="methodName">the method name
		/// </param>
		/// <param name="documentation">the javadoc documentation
		/// </param>
		/// <param name="additionalDocumentation">the caadoc documentation
		/// </param>
		/// <param name="params">the method parameters
		/// </param>
		/// <param name="returnParameter">the return type
		/// </param>
		/// <param name="style">method style flags
		/// </param>
		/// <param name="soapAction">the method action
		/// 
		/// </param>
		/// <returns> the method instance
		/// </returns>
		/// <exception cref="FrontendException">if a consistency error has been found during the generation</exception>
		com.quavanex.catjwsinfra.catjwsitools.model.IMethod createMethod(QName methodName, System.String documentation, global::java.util.List additionalDocumentation, global::java.util.List @params, com.quavanex.catjwsinfra.catjwsitools.model.IParameter returnParameter, System.String soapAction, com.quavanex.catjwsinfra.catjwsitools.model.IMethod.Style style);

		/// <summary> Creates an IParameter instance.
		/// 
		/// </summary>
         /// <param name="type">the parameter type
		/// </param>
		/// <param name="documentation">the javadoc documentation
		/// </param>
		/// <param name="additionalDocumentation">the caadoc documentation
		/// </param>
		/// <param name="paramName">the parameter name
		/// </param>
		/// <param name="directions">the set of parameter directions
		/// </param>
		/// <returns> the parameter instance
		/// </returns>
		/// <exception cref="FrontendException">if a consistency error has been found during the generation</exception>
		com.quavanex.catjwsinfra.catjwsitools.model.IParameter createParameter(com.quavanex.catjwsinfra.catjwsitools.model.IType type, System.String documentation, global::java.util.List additionalDocumentation, QName paramName, global::java.util.Set directions);

		/// <summary> Creates a Field instance.
		/// 
		/// </summary>
		/// <param name="documentation">the javadoc documentation
		/// </param>
		/// <param name="additionalDocumentation">the caadoc documentation
		/// </param>
		/// <param name="fieldName">the field name
		/// </param>
		/// <param name="type">the field type
		/// </param>
		/// <returns> the field instance
		/// </returns>
		/// <exception cref="FrontendException">if a consistency error has been found during the generation</exception>
		com.quavanex.catjwsinfra.catjwsitools.model.IField createField(QName fieldName, System.String documentation, global::java.util.List additionalDocumentation, com.quavanex.catjwsinfra.catjwsitools.model.IType type);
	}
}
