namespace com.quavanex.catjwsinfra.uddi.model
{
	
	/// <summary>
	/// Interface model class
	/// This class should be rather placed in the UDDI model implementation
	/// 
	/// Port Type tModel Information
	/// </summary>
	public sealed class PortTypeTModelInfo
	{
		// Attribute members
		
		private System.String _tModelKey;
		private System.String _tModelName;
		private System.String _wsdlItfOverviewUrl;
		/// <summary>
		/// These two WSDL fields mirror those in BindingTModelInfo but are kept in a separate
		/// class.
		/// </summary>
		private System.String _wsdlItfTargetNamespace;
		
		/// <summary> Set the Port Type tModel key</summary>
		public void  setTModelKey(System.String tModelKey)
		{
			_tModelKey = tModelKey;
		}
		/// <summary> Get the Port type tModel key</summary>
		public System.String getTModelKey()
		{
			return _tModelKey;
		}
		
		/// <summary> Set the Port Type tModel name</summary>
		public void  setTModelName(System.String name)
		{
			_tModelName = name;
		}
		/// <summary> Get the Port Type tModel name</summary>
		public System.String getTModelName()
		{
			return _tModelName;
		}
		
		/// <summary> Set the WSDL Interface TargetNamespace</summary>
		public void  setWsdlItfTargetNamespace(System.String targetNamespace)
		{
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
		
	}
}
