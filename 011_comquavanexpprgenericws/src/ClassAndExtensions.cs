/*
 * Pairs one class identifier with an array of extension identifiers, as used by the batch
 * attribute calls of the service base. Both are stored exactly as given through the two-argument
 * constructor or the setters, with no copy or check, so null or shared arrays pass straight
 * through.
 */
using System;
using com.quavanex.pprgenericws;
namespace com.quavanex.pprgenericws
{
	
	[System.Runtime.InteropServices.Guid("137885bc-3287-4844-a9ad-e99164bfa261")]
	public class ClassAndExtensions
	{
		private ClassIdentifier _ClassId;
		/// <summary>
		/// The caller's array reference is kept, so later changes to its elements show through
		/// getExtensionIDs.
		/// </summary>
		private ClassIdentifier[] _ExtensionIDs;
		
		public ClassAndExtensions()
		{
		}
		
		public ClassAndExtensions(ClassIdentifier classId, ClassIdentifier[] extensionIds)
		{
			_ClassId = classId;
			_ExtensionIDs = extensionIds;
		}
		
		public virtual ClassIdentifier getClassId()
		{
			return _ClassId;
		}
		
		public virtual void  setClassId(ClassIdentifier iValue)
		{
			_ClassId = iValue;
		}
		
		public virtual ClassIdentifier[] getExtensionIDs()
		{
			return _ExtensionIDs;
		}
		
		public virtual void  setExtensionIDs(ClassIdentifier[] iValue)
		{
			_ExtensionIDs = iValue;
		}
	}
}
