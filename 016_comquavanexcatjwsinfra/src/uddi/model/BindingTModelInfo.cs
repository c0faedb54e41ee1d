namespace com.quavanex.catjwsinfra.uddi.model
{
	
	/// <summary>
	/// Interface model class
	/// This class should be rather placed in the UDDI model implementation
	/// 
	/// Binding tModel Information
	/// </summary>
	public sealed class BindingTModelInfo
	{
		// Attribute members
		
		private System.String _tModelKey;
		/// <summary>
		/// The name is kept apart from the key; nothing ties the two together.
		/// </summary>
		private System.String _tModelName;
		private System.String _wsdlItfOverviewUrl;
		private System.String _wsdlItfTargetNamespace;
		private System.String _portTypeTModelKey;
		
		/// <summary> Set the Binding tModel key</summary>
		public void  setTModelKey(System.String tModelKey)
		{
			_tModelKey = tModelKey;
		}
		/// <summary> Get the Binding tModel key</summary>
		public System.String getTModelKey()
		{
			return _tModelKey;
		}
		
		/// <summary> Set the Binding tModel name</summary>
		public void  setTModelName(System.String name)
		{
			_tModelName = name;
		}
		/// <summary> Get the Binding tModel name</summary>
		public System.String getTModelName()
		{
			return _tModelName;
		}
		
		/// <summary> Set the WSDL Interface TargetNamespace</summary>
		public void  setWsdlItfTargetNamespace(System.String targetNamespace)
		{
			// The value is stored as given, with null allowed.
			_wsdlItfTargetNamespace = targetNamespace;
		}
		/// <summary> Get the WSDL Interface TargetNamespace</summary>
		public System.String getWsdlItfTargetNamespace()
		{
			return _wsdlItfTargetNamespace;
		}
		
		/// <summary> Set the WSDL Interface overview URL</summary>
		public void  setWsdlItfOverviewUrl(System.String overviewUrl)
		{
			_wsdlItfOverviewUrl = overviewUrl;
		}
		/// <summary> Get the WSDL Interface overview URL</summary>
		public System.String getWsdlItfOverviewUrl()
		{
			return _wsdlItfOverviewUrl;
		}
		
		/// <summary> Set the key of the Port Type tModel the binding refers to</summary>
		public void  setPortTypeTModelKey(System.String tModelKey)
		{
			_portTypeTModelKey = tModelKey;
		}
		/// <summary> Get the key of the Port Type tModel the binding refers to</summary>
		public System.String getPortTypeTModelKey()
		{
			return _portTypeTModelKey;
		}
		
	}
}
