namespace com.quavanex.catjwsinfra.directory
{
	using System;
	
	/// <summary>
	/// Holds only an interface id; the dump and check methods read it with no null guard on the
	/// InterfaceInfo itself.
	/// </summary>
	public class InterfaceInfo
	{
		// Attribute members
		
		private System.String _interfaceId;
		
		/// <summary>
		/// Constructor
		/// </summary>
		public InterfaceInfo()
		{
		}
		
		/// <summary>
		/// Set the InterfaceId.
		/// </summary>
		public virtual void  setInterfaceId(System.String interfaceId)
		{
			_interfaceId = interfaceId;
		}
		/// <summary>
		/// Get the InterfaceId.
		/// </summary>
		public virtual System.String getInterfaceId()
		{
			return _interfaceId;
		}
	}
}
