using QName = javax.xml.@namespace.QName;
namespace com.quavanex.catjwsinfra.catjwsitools.model
{
	/// <summary> This class represents an interface.
	/// An interface has a name, a possibly empty documentation, and a set of methods
	/// </summary>
	public interface IInterface:IModelElement
	{
		
		/// <summary>* Getters
		/// *
		/// </summary>
        /// <returns> the model associated to this interface
        /// 
        /// </returns>
        IModel getModel();
		
		/// <summary>* The methods belonging to this interface
		/// <br>
		/// </summary>
        /// <returns> the methods belonging to this interface
        /// 
        /// </returns>
        java.util.List getMethods();
	}
}
