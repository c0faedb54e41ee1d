using System;
namespace com.quavanex.selveto.ipdif
{
	/// <summary>Creation Date: 2/18/2000 3:21:19 PM
	/// </summary>
	/// 
	
	public interface IPDType
	{
		//
		// Get property (Read Only)
		//
		/// 
		/// <summary>@type : java.lang.String
		/// 
		/// @type : java.lang.Long
		/// 
		/// @type : java.lang.Double
		/// 
		/// @type : java.lang.Double
		/// 
		/// 
		/// Get property (Read Only)
		/// </summary>
		/// <param name="key">
		/// </param>
		Object getProperty(int key);// throws PPRIPDException;
		/// <summary>
		/// These enumerations describe the type's schema, giving the attribute names valid for
		/// getAttribute together with the groups and pages.
		/// </summary>
		java.util.Enumeration getAttributeEnum();// throws PPRIPDException;
		java.util.Enumeration getGroupEnum();// throws PPRIPDException;
		java.util.Enumeration getPageEnum();// throws PPRIPDException;
	}
}
