using System;
namespace com.quavanex.selveto.ipdif
{
	/// <summary>Creation Date: 2/18/2000 3:21:19 PM
	/// </summary>
	public interface IPDGroup
	{
		/// 
		/// <summary>
		/// For key IPDTYPE_NAME a String is returned
		/// For key IPDTYPE_WEIGHT a float is returned
		/// </summary>
		/// <param name="key"> integer</param>
		/// <returns> IPDTYPE_NAME a String is returned, For key IPDTYPE_WEIGHT a float is returned.</returns>
		Object getProperty(int key);// throws PPRIPDException;
	}
}
