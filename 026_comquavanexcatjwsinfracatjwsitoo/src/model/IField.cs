using QName = javax.xml.@namespace.QName;
namespace com.quavanex.catjwsinfra.catjwsitools.model
{
	/// <summary> This interface represents a struct field.</summary>
	public interface IField:IModelElement
	{
		
		/// <summary> Getters:
		/// 
		/// Returns the type of the field
		/// 
		/// </summary>
		
		IType getType();
		
		/// <summary> Returns the type of the field
		/// 
		/// </summary>
		
		IStructureType getStructure();
		
		/// <summary> Queries whether the field should be marshaled as an attribute.
		/// 
		/// </summary>
		/// <returns> true if the field should be marshaled as an attribute, false otherwise
		/// 
		/// </returns>
		
		bool marshalAsAttribute();
	}
}
