using QName = javax.xml.@namespace.QName;

namespace com.quavanex.catjwsinfra.catjwsitools.model
{
	/// <summary> This class represents an IDL model.
	/// A model has a name, a possibly empty documentation, and a set of interfaces
	/// </summary>
	public interface IModel:IModelElement
	{
		
		/// <summary>* Querying method:
		/// *
		/// </summary>
        /// <returns> the interfaces declared in this model
        /// 
        /// </returns>
        java.util.Set getInterfaces();
		
		/// <summary> Returns the exceptions declared in this model
		/// 
		/// </summary>
        java.util.Set getExceptions();
	}
}
