namespace com.quavanex.catjwsinfra.uddi.model
{
	
	/// <summary>
	/// Interface model class
	/// This class should be rather placed in the UDDI model implementation
	/// 
	/// Category tModel Information
	/// </summary>
	public sealed class CategoryTModelInfo
	{
		// Attribute members
		
		private System.String _tModelKey;
		/// <summary>
		/// This class holds only a key and a name, with no values checked.
		/// </summary>
		private System.String _tModelName;
		
		/// <summary> Set the Category tModel key</summary>
		public void  setTModelKey(System.String tModelKey)
		{
			_tModelKey = tModelKey;
		}
		/// <summary> Get the Category tModel key</summary>
		public System.String getTModelKey()
		{
			return _tModelKey;
		}
		
		/// <summary> Set the Category tModel name</summary>
		public void  setTModelName(System.String name)
		{
			_tModelName = name;
		}
		/// <summary> Get the Category tModel name</summary>
		public System.String getTModelName()
		{
			return _tModelName;
		}
		
	}
}
