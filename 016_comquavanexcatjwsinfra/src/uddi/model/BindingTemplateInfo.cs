namespace com.quavanex.catjwsinfra.uddi.model
{
	
	/// <summary>
	/// Interface model class
	/// This class should be rather placed in the UDDI model implementation
	/// 
	/// Binding Template Information
	/// </summary>
	public sealed class BindingTemplateInfo
	{
		// Attribute members
		
		private System.String _bindingKey;
		/// <summary>
		/// The access point is stored as given; nothing here checks its form or length.
		/// </summary>
		private System.String _accessPoint;
		private System.String _portTypeTModelKey;
		private System.String _bindingTModelKey;
		/// <summary>
		/// The port name is stored as given.
		/// </summary>
		private System.String _portName;
		
		/// <summary> set the binding template key</summary>
		public void  setBindingKey(System.String bindingKey)
		{
			// Every setter here stores the reference without checks, so null or empty values pass
			// through.
			_bindingKey = bindingKey;
		}
		/// <summary> Get the binding template key</summary>
		public System.String getBindingKey()
		{
			return _bindingKey;
		}
		
		/// <summary> set the access point</summary>
		public void  setAccessPoint(System.String accessPoint)
		{
			_accessPoint = accessPoint;
		}
		/// <summary> Get the access point</summary>
		public System.String getAccessPoint()
		{
			return _accessPoint;
		}
		
		/// <summary> Set the Port Type TModel Key</summary>
		public void  setPortTypeTModelKey(System.String tModelKey)
		{
			_portTypeTModelKey = tModelKey;
		}
		/// <summary> Get the Port Type TModel Key</summary>
		public System.String getPortTypeTModelKey()
		{
			return _portTypeTModelKey;
		}
		
		/// <summary> Set the Binding TModel Key</summary>
		public void  setBindingTModelKey(System.String tModelKey)
		{
			// This key is held apart from the port type tModel key; both are set separately.
			_bindingTModelKey = tModelKey;
		}
		/// <summary> Get the Binding TModel Key</summary>
		public System.String getBindingTModelKey()
		{
			// Returns null until the setter has been called.
			return _bindingTModelKey;
		}
		
		/// <summary> set the port name</summary>
		public void  setPortName(System.String name)
		{
			_portName = name;
		}
		/// <summary> Get the port name</summary>
		public System.String getPortName()
		{
			return _portName;
		}
		
	}
}
