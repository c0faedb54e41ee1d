using System;
using CATTrace = com.quavanex.catjsystem.CATTrace;
namespace com.quavanex.selveto.ipdifcomimpl {
	
	/// <summary>
	/// Base for all wrappers: carries the client ID that every profiler measurement is keyed on.
	/// </summary>
	public class IPDBasicImplCOM {
		
		/// <summary>
		/// Shared across all wrappers and all clients; nothing here assigns them.
		/// </summary>
		public static CATTrace _trace = CATTrace.getTrace("IPDTrace");
		public static CATTrace _datatrace = CATTrace.getTrace("IPDDataTrace");
		public static CATTrace _querytrace = CATTrace.getTrace("IPDQueryTrace");
		
		//--------------------
		//-- PRIVATE FIELDS --
		//--------------------
		
		// -- Identifier of the client for which this object is built
		private System.Int32 _clientID = - 1;
		
		/// <summary>
		/// Derived objects receive their creator's ID, so one client's whole object graph reports
		/// under a single ID.
		/// </summary>
		public  IPDBasicImplCOM(System.Int32 clientID) 
		{
			_clientID = clientID;
		}
		
		//----------------------
		//-- PUBLIC FUNCTIONS --
		//----------------------
		
		/// <summary> Returns the client identifier.
		/// 
		/// </summary>
		/// <returns> Client identifier.
		/// </returns>
		public virtual System.Int32 getClientID()
		{
			return _clientID;
		}
		
		/// <summary> To set an explicit client identifier. This function should be call ONLY on
		/// the <code>IPDBasicImplCOM</code> root objects as all other instances are linked to any of these.
		/// </summary>
		public virtual void  setClientID(System.Int32 clientID)
		{
			_clientID = clientID;
		}
		
		/// <summary> Creates and returns a copy of this object.</summary>
		/// <returns>
		/// </returns>
		/// <throws>  java.lang.CloneNotSupportedException </throws>
		/// <summary>     if the object's class does not support the Cloneable
		/// interface. Subclasses that override the clone method
		/// can also throw this exception to indicate that an
		/// instance cannot be cloned.
		/// </summary>
		/// <seealso cref="java.lang.Cloneable">
		/// </seealso>
		public virtual System.Object MemberwiseClone()
		{
			//!! WARNING !! Don't change following line !!!!!!!!
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
			// The vjslib clone call must stay ahead of the memberwise copy, as the warning above
			// insists; the copy shares the same COM reference and client ID.
			return base.MemberwiseClone();
		}
	}
}
