namespace com.quavanex.catjwsinfra.directory
{
	using System;
	
	/// <summary>
	/// Service description.
	/// </summary>
	public class ServiceInfo
	{
		// Attribute members
		
		private CategorizationInfo[] _categorization;
		/// <summary>
		/// The dump and check methods call getInterfaceId on this without a null test, so it must
		/// be set first.
		/// </summary>
		private InterfaceInfo _interface;
		private System.String _description;
		private System.String _serviceId;
		private System.String _accessPoint;
		
		/// <summary>
		/// Constructor
		/// </summary>
		public ServiceInfo()
		{
		}
		
		/// <summary>
		/// Set the categorization.
		/// </summary>
		public virtual void  setCategorization(CategorizationInfo[] categorization)
		{
			// The array is stored by reference; changing it later changes what queries see.
			_categorization = categorization;
		}
		/// <summary>
		/// Get the categorization.
		/// </summary>
		public virtual CategorizationInfo[] getCategorization()
		{
			return _categorization;
		}
		
		/// <summary>
		/// Set the interface.
		/// </summary>
		public virtual void  setInterface(InterfaceInfo interf)
		{
			_interface = interf;
		}
		/// <summary>
		/// Get the interface.
		/// </summary>
		public virtual InterfaceInfo getInterface()
		{
			return _interface;
		}
		
		/// <summary>
		/// Set the description.
		/// </summary>
		public virtual void  setDescription(System.String description)
		{
			_description = description;
		}
		/// <summary>
		/// Get the description.
		/// </summary>
		public virtual System.String getDescription()
		{
			return _description;
		}
		
		/// <summary>
		/// Set the serviceId.
		/// </summary>
		public virtual void  setServiceId(System.String serviceId)
		{
			// This id is the map key in the local directory, so a second service with the same id
			// replaces the first.
			_serviceId = serviceId;
		}
		/// <summary>
		/// Get the serviceId.
		/// </summary>
		public virtual System.String getServiceId()
		{
			return _serviceId;
		}
		
		/// <summary>
		/// Set the accessPoint.
		/// </summary>
		public virtual void  setAccessPoint(System.String accessPoint)
		{
			_accessPoint = accessPoint;
		}
		/// <summary>
		/// Get the accessPoint.
		/// </summary>
		public virtual System.String getAccessPoint()
		{
			return _accessPoint;
		}
	}
}
