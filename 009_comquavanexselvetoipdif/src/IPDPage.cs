using System;
namespace com.quavanex.selveto.ipdif
{
	/// <summary>Creation Date: 2/18/2000 3:21:19 PM
	/// </summary>
	/// 
	
	public interface IPDPage
	{
		/// 
		/// <summary>For key  IPDTYPE_NAME a String is returned</summary>
		Object getProperty(int key);// throws PPRIPDException;
	}
}
