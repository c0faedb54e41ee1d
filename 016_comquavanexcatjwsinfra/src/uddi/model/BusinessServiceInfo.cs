namespace com.quavanex.catjwsinfra.uddi.model
{
	
	/// <summary>
	/// Interface model class
	/// This class should be rather placed in the UDDI model implementation
	/// 
	/// Business Service Information
	/// Service categorization is not taken into account : not useful for server
	/// side compatibility directory.
	/// </summary>
	public sealed class BusinessServiceInfo
	{
		// Attribute members
		
		private System.String _serviceKey;
		/// <summary>
		/// No length rules apply in this class; the directory's 255-character check covers
		/// ServiceInfo only.
		/// </summary>
		private System.String _serviceName;
		private System.String _wsdlImplOverviewUrl;
		private System.String _wsdlImplTargetNamespace;
		/// <summary>
		/// A service holds only one binding template, not a list.
		/// </summary>
		private BindingTemplateInfo _bindingTemplate;
		
		/// <summary> Set  the service key</summary>
		public void  setServiceKey(System.String serviceKey)
		{
			_serviceKey = serviceKey;
		}
		/// <summary> Get the service key</summary>
		public System.String getServiceKey()
		{
			return _serviceKey;
		}
		
		/// <summary> Set the service name</summary>
		public void  setServiceName(System.String name)
		{
			_serviceName = name;
		}
		/// <summary> Get the service name</summary>
		public System.String getServiceName()
		{
			return _serviceName;
		}
		
		/// <summary> Set the WSDL Implementation overview URL</summary>
		public void  setWsdlImplOverviewUrl(System.String overviewUrl)
		{
			_wsdlImplOverviewUrl = overviewUrl;
		}
		/// <summary> Get the WSDL Implementation overview URL</summary>
		public System.String getWsdlImplOverviewUrl()
		{
			return _wsdlImplOverviewUrl;
		}
		
		/// <summary> Set the WSDL Implementation TargetNamespace</summary>
		public void  setWsdlImplTargetNamespace(System.String targetNamespace)
		{
			_wsdlImplTargetNamespace = targetNamespace;
		}
		/// <summary> Get the WSDL Implementation TargetNamespace</summary>
		public System.String getWsdlImplTargetNamespace()
		{
			return _wsdlImplTargetNamespace;
		}
		
		/// <summary> Set the binding template information</summary>
		public void  setBindingTemplateInfo(BindingTemplateInfo detail)
		{
			// The reference is shared, not copied, so later changes to detail show through here.
			_bindingTemplate = detail;
		}
		/// <summary> Get the  binding template information</summary>
		public BindingTemplateInfo getBindingTemplateInfo()
		{
			return _bindingTemplate;
		}
		
	}
}
