using System;
namespace com.quavanex.selveto.ipdif
{

	/// 
	/// <summary>The IPDConfigFactory class provides methods for the 
	/// construction and initialization of IPDConfig 
	/// parent child objects.</summary>
	/// 
    public interface IPDConfigFactory {

		/// 
		/// <summary>This method get an <CODE>IPDType</CODE> object for  type converter.</summary>
		/// <param name="typeName"> name of the type to get an specified IPDType
		/// </param>
		/// <returns><CODE> IPDType</CODE></returns>
		IPDType getType(String typeName, String configuration);// throws PPRIPDException;
		/// 
		/// <summary>This method gives an enumaration of parent child relationship.</summary>
		/// 
		/// <param name="bdo"> A bdo parameter to start with.</param>
		/// <param name="browserId"> browserId for parentchild info collection should be 
		///                     the real id for the first level, 
		///                     parentchild info in the level inself will have the
		///                     browserId="".
		/// </param>
		java.util.Enumeration getPCEnum(IPDBaseDataObject bdo,
			String typeName,
			String browserId,
			int filter); //throws PPRIPDException;
		/// <summary>
		/// getPCEnum2 has the same parameters as getPCEnum, so callers must choose between the two
		/// by name.
		/// </summary>
		java.util.Enumeration getPCEnum2(IPDBaseDataObject bdo,
			String typeName,
			String browserId,
			int filter); //throws PPRIPDException;
		java.util.Enumeration getParentChildEnum(String typeName, String configuration); //throws PPRIPDException;
		java.util.Enumeration getPPRRelationsEnum(IPDBaseDataObject parent, String configuration); //throws PPRIPDException;
		/// <summary>
		/// This overload takes the parent as an id string where the other takes an object, so the
		/// two calls are kept apart only by the parameter type.
		/// </summary>
		java.util.Enumeration getPPRRelationsEnum(String parent, String configuration); //throws PPRIPDException;
	}
}
