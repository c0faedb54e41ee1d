namespace com.quavanex.catjwsinfra.directory
{
	using System;
	
	/// <summary>
	/// Informations about a categorization (name value) pairs.
	/// </summary>
	public class CategorizationInfo
	{
		/// <summary>
		/// Predefined categorizations :
		/// DS_SERVER_TYPE
		/// DS_INTERFACE
		/// DS_DOMAIN
		/// DS_OBJECT_TYPE
		/// DS_VERSION
		/// DS_CAA_VISIBILITY
		/// </summary>
		public const System.String DS_SERVER_TYPE = "ds-server-type";
		
		/// <summary>
		/// Predefined categorizations :
		/// DS_SERVER_TYPE
		/// DS_INTERFACE
		/// DS_DOMAIN
		/// DS_OBJECT_TYPE
		/// DS_VERSION
		/// DS_CAA_VISIBILITY
		/// </summary>
		public const System.String DS_INTERFACE = "ds-interface";
		
		/// <summary>
		/// Predefined categorizations :
		/// DS_SERVER_TYPE
		/// DS_INTERFACE
		/// DS_DOMAIN
		/// DS_OBJECT_TYPE
		/// DS_VERSION
		/// DS_CAA_VISIBILITY
		/// </summary>
		public const System.String DS_DOMAIN = "ds-domain";
		
		/// <summary>
		/// Predefined categorizations :
		/// DS_SERVER_TYPE
		/// DS_INTERFACE
		/// DS_DOMAIN
		/// DS_OBJECT_TYPE
		/// DS_VERSION
		/// DS_CAA_VISIBILITY
		/// </summary>
		public const System.String DS_OBJECT_TYPE = "ds-object-type";
		
		/// <summary>
		/// Predefined categorizations :
		/// DS_SERVER_TYPE
		/// DS_INTERFACE
		/// DS_DOMAIN
		/// DS_OBJECT_TYPE
		/// DS_VERSION
		/// DS_CAA_VISIBILITY
		/// </summary>
		public const System.String DS_VERSION = "ds-version";
		
		/// <summary>
		/// Predefined categorizations :
		/// DS_SERVER_TYPE
		/// DS_INTERFACE
		/// DS_DOMAIN
		/// DS_OBJECT_TYPE
		/// DS_VERSION
		/// DS_CAA_VISIBILITY
		/// </summary>
		public const System.String DS_CAA_VISBILITY = "ds-caa-visibility";
		
		// Attribute members
		
		private System.String _name;
		/// <summary>
		/// Name and value are compared by exact string equality in directory queries, so case and
		/// spaces matter.
		/// </summary>
		private System.String _value;
		
		/// <summary>
		/// Constructor
		/// </summary>
		public CategorizationInfo()
		{
		}
		
		/// <summary>
		/// Set the name.
		/// </summary>
		public virtual void  setName(System.String name)
		{
			// Null is accepted here, but the persistent directory's check rejects a null name or
			// one over 255 characters.
			_name = name;
		}
		/// <summary>
		/// Get the name.
		/// </summary>
		public virtual System.String getName()
		{
			return _name;
		}
		
		/// <summary>
		/// Set the value.
		/// </summary>
		public virtual void  setValue(System.String value)
		{
			// Null is accepted here, but the local query calls Equals on the stored value, so a
			// null value there throws.
			_value = value;
		}
		/// <summary>
		/// Get the value.
		/// </summary>
		public virtual System.String getValue()
		{
			return _value;
		}
	}
}
