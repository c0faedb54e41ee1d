/*
 * Holds one object id and two integer lock modes, one to add and one to delete, as a mutable
 * record. Every constructor resets the fields and then sets them through the virtual setters.
 */
using System;
namespace com.quavanex.selveto.ipdif
{
	
	public class IPDLockData
	{

		private String _objectId;
		private int _addLockMode;
		private int _delLockMode;

		//*****************************************************
		//
		// Constructors
		//
		//*****************************************************

		public IPDLockData()
		{
			// Ends with an empty id rather than null, and both modes at 0.
			_objectId = null;
			_addLockMode = 0;
			_delLockMode = 0;

			setObjectId( "" );
		}


		public IPDLockData( String objectId )
		{
			_objectId = null;
			_addLockMode = 0;
			_delLockMode = 0;
			setObjectId( objectId );
		}


		public IPDLockData( String objectId, int addLockMode , int delLockMode )
		{
			_objectId = null;
			_addLockMode = 0;
			_delLockMode = 0;
			setObjectId( objectId );
			// Modes are stored as given, with no range or bit check; for example ("x", 1, 2)
			// prints as IPDLockData(x, 1, 2).
			setAddLockMode( addLockMode );
			setDelLockMode( delLockMode );
		}


		//*****************************************************
		//
		// Get/Set Values
		//
		//*****************************************************

		public virtual String getObjectId() {
			return _objectId;
		}
		public virtual int getAddLockMode() {
			return _addLockMode;
		}
		public virtual int getDelLockMode() {
			return _delLockMode;
		}

		public virtual void setObjectId( String objectId ) {
			_objectId = objectId;
		}
		public virtual void setAddLockMode( int addLockMode ) {
			_addLockMode = addLockMode;
		}
		public virtual void setDelLockMode( int delLockMode ) {
			_delLockMode = delLockMode;
		}

		//*****************************************************
		//
		// Overwriten Standard Methods
		//
		//*****************************************************

		public override String ToString()
{
// A null id appends nothing, so new IPDLockData(null) prints as IPDLockData(, 0, 0).
return new 
	System.Text.StringBuilder().Append( "IPDLockData(" ).Append( _objectId ).Append( 
	", " ).Append( _addLockMode ).Append( ", " ).Append( _delLockMode ).Append( ")" )
	.ToString();
}
		/// <summary>
		/// The returned copy comes from base.MemberwiseClone, a shallow copy of all three fields.
		/// </summary>
		public new virtual Object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone( this );
			return
				base.MemberwiseClone();
		}
	}
}
