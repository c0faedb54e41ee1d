/*
 * Holds a class's name, byte ID, optional package ID, comment and extension flag as plain get/set
 * state. The two-argument constructor chains to the three-argument one with a null package ID. No
 * constructor sets the comment or the extension flag, so the flag stays false until setIsExtension
 * is called.
 */
using System;
using com.quavanex.pprgenericws;
namespace com.quavanex.pprgenericws
{
	
	[System.Runtime.InteropServices.Guid("16ae36c8-0eb2-4542-8d5e-f5656eed87fe")]
	public class ClassIdentifier
	{
		private string _Comment;
		private sbyte[] _ID;
		private bool _IsExtension;
		private string _Name;
		private sbyte[] _pkID;
		
		public ClassIdentifier()
		{
		}
		
		/// <summary>
		/// Chaining keeps one assignment path for both constructors; getpkID returns null for
		/// objects built this way.
		/// </summary>
		public ClassIdentifier(string iClassName, sbyte[] iClassID):this(iClassName, iClassID, null)
		{
		}
		
		public ClassIdentifier(string iClassName, sbyte[] iClassID, sbyte[] ipkID)
		{
			_Name = iClassName;
			_ID = iClassID;
			_pkID = ipkID;
		}
		
		public virtual string getComment()
		{
			return _Comment;
		}
		
		public virtual void  setComment(string iValue)
		{
			_Comment = iValue;
		}
		
		public virtual sbyte[] getID()
		{
			return _ID;
		}
		
		public virtual void  setID(sbyte[] iValue)
		{
			_ID = iValue;
		}
		
		public virtual bool getIsExtension()
		{
			return _IsExtension;
		}
		
		public virtual void  setIsExtension(bool iValue)
		{
			_IsExtension = iValue;
		}
		
		public virtual string getName()
		{
			return _Name;
		}
		
		public virtual void  setName(string iValue)
		{
			_Name = iValue;
		}
		
		public virtual sbyte[] getpkID()
		{
			return _pkID;
		}
		
		public virtual void  setpkID(sbyte[] iValue)
		{
			_pkID = iValue;
		}
	}
}
