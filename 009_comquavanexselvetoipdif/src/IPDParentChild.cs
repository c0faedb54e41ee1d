using System;
namespace com.quavanex.selveto.ipdif
{
	/// <summary>
	/// Each key passed to getProperty selects one read-only property of the relation. The comment
	/// above names Long as the returned type.
	/// </summary>
	public interface IPDParentChild
	{
		//
		// Get property (Read Only)
		//
		/// 
		/// <summary>@type : java.lang.Long
		/// 
		/// 
		/// Get property (Read Only)
		/// </summary>
		/// <param name="at">
		/// </param>
		Object getProperty(int at);// throws PPRIPDException;
		/// <summary>
		/// getPCInfo takes the same browserId convention as getPCEnum, where an empty string marks
		/// entries inside a level.
		/// </summary>
		IPDPCInfo getPCInfo(String browserId);// throws PPRIPDException;
		java.util.Enumeration getPCInfoEnum();// throws PPRIPDException;
	}
}
