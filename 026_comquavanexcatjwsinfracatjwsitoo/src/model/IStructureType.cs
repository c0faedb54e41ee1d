using QName = javax.xml.@namespace.QName;

namespace com.quavanex.catjwsinfra.catjwsitools.model
{
    using List = java.util.List;
	
	/// <summary> A type describing a record (a struct) composed of a set of fields</summary>
	public interface IStructureType:IType
	{
		
		/// <summary>* Getters
		/// *
		/// 
		/// Returns the fields
		/// </summary>
		
		List getFields();
	}
}
