using QName = javax.xml.@namespace.QName;
namespace com.quavanex.catjwsinfra.catjwsitools.model
{
	/// <summary> This interface represents an exception</summary>
	public interface IException:IModelElement
	{
		
		/// <summary>* Getters:
		/// *
		/// </summary>
		
		/// <summary> Returns the structure type of the exception
		/// 
		/// </summary>
		
		IType getType();
		
		/// <summary> Returns the methods for which this is a possible exception type
		/// 
		/// </summary>
		
		java.util.Set getMethods();
	}
}
