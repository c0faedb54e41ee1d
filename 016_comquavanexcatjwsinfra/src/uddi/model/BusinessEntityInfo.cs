namespace com.quavanex.catjwsinfra.uddi.model
{
	
	/// <summary>
	/// Interface model class
	/// This class should be rather placed in the UDDI model implementation
	/// 
	/// Business Entity Information
	/// </summary>
	public sealed class BusinessEntityInfo
	{
		// Attribute members
		
		private System.String _businessKey;
		/// <summary>
		/// Name and description are plain strings with no length limit in this class.
		/// </summary>
		private System.String _businessName;
		private System.String _description;
		
		/// <summary> set the business entity key</summary>
		public void  setBusinessKey(System.String businessKey)
		{
			// No check is made on the key, so duplicates or null are allowed here.
			_businessKey = businessKey;
		}
		/// <summary> Get the business entity key</summary>
		public System.String getBusinessKey()
		{
			return _businessKey;
		}
		
		/// <summary> set the business entity name</summary>
		public void  setBusinessName(System.String name)
		{
			_businessName = name;
		}
		/// <summary> Get the business entity name</summary>
		public System.String getBusinessName()
		{
			return _businessName;
		}
		
		/// <summary> set the business entity description</summary>
		public void  setDescription(System.String description)
		{
			_description = description;
		}
		/// <summary> Get the business entity description</summary>
		public System.String getDescription()
		{
			return _description;
		}
		
	}
}
