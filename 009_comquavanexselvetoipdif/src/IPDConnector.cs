using System;

using WebServicePerformance = com.quavanex.selveto.pprwebbrowser.util.WebServicePerformance;

namespace com.quavanex.selveto.ipdif
{
	/// <summary>Creation Date: 2/18/2000 3:21:19 PM
	/// Allow the connection to a IPD database</summary>
	/// 
	
	public interface IPDConnector
	{		
		/// <summary>
		/// These accessors return per-connection objects. The roots give the entry points into the
		/// project, archive, system element and object storage trees.
		/// </summary>
		WebServicePerformance getPerfo();
		int getClientId();
		IPDBaseDataObject getProjectRoot();
		IPDBaseDataObject getArchivRoot();
		IPDBaseDataObject getSystemElementsRoot();
		IPDBaseDataObject getObjectStorageRoot();
		/// <summary>
		/// getQuery returns the query held by the connector, while getNewQuery returns a new one.
		/// Search conditions set through getQuery are therefore shared by every caller of getQuery
		/// on this connector.
		/// </summary>
		IPDQuery getQuery();
		IPDConfigFactory getConfigFactory();
		String getConfigName();
		/// <summary>
		/// The transaction calls here work on the connector's session, while the calls of the same
		/// name on IPDBaseDataObject work on a single object.
		/// </summary>
		void commitTransaction();// throws PPRIPDException;
		
		/// 
		/// <summary>
		/// This method discards all changes of this object.
		/// </summary>
		void rollbackTransaction();// throws PPRIPDException;
		/// <summary>
		/// destroy ends the session, and IPDLogin documents it as the way to log out.
		/// </summary>
		void destroy();// throws PPRIPDException;

		/// 
		/// <summary>
		/// This method cast a string to a BDO object
		/// </summary>
		/// <param name="objectId"> </param>
		/// <returns> com.quavanex.selveto.ipdif.IPDBaseDataObject</returns>
		IPDBaseDataObject findBdoById(String objectId);// throws PPRIPDException, PPRIPDObjectNotFoundException;

		/// 
		/// <summary>
		/// This method cast an identifier to a BDO object
		/// </summary>
		/// <param name="anIdentifier"> identifier</param>
		/// <returns> IPDBaseDataObject</returns>
		IPDBaseDataObject findBdoById(com.quavanex.pprgenericws.Identifier anIdentifier);// throws PPRIPDException, PPRIPDObjectNotFoundException;

		/// 
		/// <summary>
		/// Find Parent-Objects of shape
		/// </summary>
		/// <param name="iID"></param>
		/// <returns> Vector</returns>
		java.util.Vector findParents(String iID);// throws PPRIPDException, PPRIPDObjectNotFoundException;

		/// 
		/// <summary>
		/// Find Parent-Objects of shape
		/// </summary>
		/// <param name="iID null accepted"></param>
		/// <returns> Vector</returns>
		java.util.Vector findParents(com.quavanex.pprgenericws.Identifier iID);// throws PPRIPDException, PPRIPDObjectNotFoundException;

		/// 
		/// <summary>
		/// This method find all parents from this object
		/// </summary>
		/// <returns> java.util.Vector</returns>
		java.util.Vector findParents(IPDBaseDataObject iChild);// throws PPRIPDException, PPRIPDObjectNotFoundException;

		/// 
		/// <summary>
		/// Returns the Lca name for the user namen given
		/// </summary>
		/// <returns> String</returns>
		String getLcaUserName(String iIPDUsername);// throws PPRIPDException, PPRIPDObjectNotFoundException;

		/// 
		/// <summary>
		/// This method returns a new Query Object.
		/// </summary>
		/// <returns> IPDQuery</returns>
		IPDQuery getNewQuery();// throws PPRIPDException, PPRIPDNoServerException;

		/// 
		/// <summary>
		/// 
		/// This method finds all Objects in a Query Object
		/// 
		/// </summary>
		java.util.Enumeration findBdoEnumByVpmId(IPDQuery query, String vpmId);// throws PPRIPDException;

		/// 
		/// <summary>
		/// This method returns the BaseDatatObject (maybe VPM) of a VpmId.
		/// Returned Object can be null!
		/// </summary>
		IPDBaseDataObject findBdoByVpmId(IPDQuery query, String vpmId);// throws PPRIPDException;

		/// 
		/// <summary>
		/// This method finds all InstanceObjects in a Query Object
		/// </summary>
		java.util.Enumeration findBdoEnumByVpmInstanceId(IPDQuery query, String vpmId);// throws PPRIPDException;

		/// 
		/// <summary>
		/// This method returns the InstanceObjects using VPMID
		/// </summary>
		IPDBaseDataObject findBdoByVpmInstanceId(IPDQuery query, String vpmId);// throws PPRIPDException;

		/// 
		/// <summary>
		/// This method creates a Vector with PPR-Objects from certain 
		/// types related with the ActionId
		/// </summary>
		IPDBaseDataObject findBdoByActionId(String ActionId);// throws PPRIPDException ;

		/// 
		/// <summary>
		/// This method updates the locks from the databse for all object in the 
		/// vector.
		/// iLockdata is a vector of IPDLockData objects which contains the states
		/// to add or delete. Every object id must be present just once over
		///all IPDLockData Objects.
		/// 
		/// iNewLockState is a bitvector, which have to have the same size
		/// and order as the lockdata vector. It's a kind of return vector:
		/// there are as bits
		/// LOCKSTATE_NO_CHANGE
		/// LOCKSTATE_LOCKED
		/// LOCKSTATE_NOT_LOCKED
		/// LOCKSTATE_SELF_LOCKED
		/// </summary>
		java.util.Vector updateObjectLocks(java.util.Vector lockdata, java.util.Vector oNewLockState);// throws PPRIPDException ;
		
		/// 
		/// <summary>
		/// This method returns all BDOs of certain types using an hashtabe containing query
		/// attributes.
		/// </summary>
		/// <param name="compiledQuery"> Objects that represent single database queries. A query type must be one of:
		/// get
		/// getall
		/// findbytype
		/// findbydbid
		/// childof
		/// parentof
		/// lockinfo
		/// get
		/// Gets the specified object from the database.
		/// Attributes                     Values
		/// entity                   the type name of the objects to be retrieved
		/// uid                      (optional) the set of uids to be retrieved, in
		/// comma-separated, quote-protected form
		/// scope                    if equal to ALL, returns information about all
		/// objects right and left of this one to the extent
		/// specified in the GetInfo field
		/// getall
		/// Gets all the specified objects of a certain type.
		/// Attributes                     Values
		/// entity                   the type name of the objects to be retrieved
		/// max                      (optional) the maximum number of objects to
		/// return, 0 or blank implies all matching query
		/// conditions
		/// ascending                (optional) true or false to specify sort order,
		/// Defaults to true
		/// last                     (optional) set to true or false following a
		/// previous getall query to indicate whether the
		/// last item retrieved was the last one associated
		/// with the query, there are more objects to retrieve
		/// (if this is false, there are more items of this type
		/// matching the query, but they have been truncated
		/// by the max attribute above), or undefined (no max
		/// was specified)
		/// lastsearchtype           (optional) contains the type name of the last
		/// item returned by the last invocation of getall for
		/// the specified query
		/// lastsearchsortvalue      (optional) Contains the value of the sort
		/// attribute of the last item returned by the last
		/// invocation of getall for the specified query
		/// (defaults to entity-id)
		/// lastsearchuid            (optional) contains the value of the uid
		/// attribute of the last item returned by the last
		/// invocation of getall for the specified query
		/// 
		/// findbytype
		/// Gets all the objects of a certain type that have a specified name and
		/// optional joinKey. The joinKey is used to identify the owning object
		/// which indicates that an object is available for searching, and
		/// essentially distinguishes one child instance in a collection of
		/// children.
		/// 
		/// Attributes                     Values
		/// entity                   the type name of the objects to be searched for
		/// name                     the name of an object to be retrieved, of type
		/// entity
		/// joinkey                  (optional) the join key of an object to be
		/// retrieved, used to distinguish between two objects
		/// with the same name that are children of the same
		/// owning instance
		/// 
		/// findbyname
		/// Gets the object of a certain name (case sensitive)
		/// 
		/// Attributes                     Values
		/// entity                   the type name of the objects to be searched for
		/// name                     the name of an object to be retrieved, of type
		/// entity
		/// 
		/// findbydbid
		/// Gets an object of a certain type that has a specified database id.
		/// 
		/// Attributes                     Values
		/// entity                   the type name of the objects to be searched for
		/// dbid                     the database id of the object to be retrieved
		/// 
		/// childof
		/// Gets all the objects of a certain type that are children of a given parent,
		/// and are physically related to that parent with a given relation type. The
		/// folder attribute is consulted if the information is available.
		/// 
		/// Attributes                     Values
		/// entity                   the type name of the objects to be retrieved
		/// parent_uid               the uid of the parent of the objects to be
		/// retrieved
		/// relation_entity          the type name of the relation between the parent
		/// and the children being retrieved
		/// folder                   (Not used now) (optional) the folder name of the
		/// children being retrieved
		/// 
		/// parentof
		/// Gets all the objects of a certain type that are parents of a given child,
		/// and are physically related to that parent with a given relation type. The
		/// folder attribute is consulted if the information is available.
		/// 
		/// Attributes                     Values
		/// entity                   the type name of the objects to be retrieved
		/// child_uid                the uid of the child of the objects to be
		/// retrieved
		/// relation_entity          the type name of the relation between the parent
		/// and the children being retrieved
		/// folder                   (Not used now) (optional) the folder name of the
		/// children being retrieved
		/// 
		/// lockinfo
		/// Gets information about the lock, if any, on a specified object.
		/// 
		/// Attributes                     Values
		/// entity                   the type name of the objects whose lock
		/// information is to be retrieved
		/// uid                      the uids of the objects whose lock information is
		/// to be retrieved
		/// </param>
		/// <returns> Enumeration of Hashtables, with each row represents one object</returns>
		java.util.Enumeration queryObjects(java.util.Hashtable compiledQuery);// throws PPRSelectException, PPRIPDException;

		/// <summary>
		/// isComObject and getComId let a COM client identify objects it holds. getComId can throw,
		/// so callers can test with isComObject first.
		/// </summary>
		bool isComObject(Object iObject);
		String getComId(Object iObject);// throws PPRIPDException;
		
		
		/// <summary>
		/// this method allow a com client to acces a data by it's keyname
		/// as of R16, only the entire username is used
		/// i.e 'keyName' [name of the key, which is to be retrieved]
		/// is unanimous
		/// 'valueName' [name of the value, which is to be retrived]
		/// is unanimous
		/// the valueName argument can be sent as an empty string
		/// if valueName = "", then all the values of the key specifed by 'keyName'
		/// are returned in a comma separated string format (value,value,...).
		/// If valueName is also specified, then the key value of the valueName
		/// is returned in a String format.
		/// </summary>
		/// <param name="iKeyName"> </param>
		/// <returns>, entire data associated with the key is returned in a String
		///          seperated by comma</returns>
		String getGlobalData(String iKeyName, String iValueName);

		/// <summary>
		/// this method allow a com client to acces a data by it's keyname
		/// as of R16, only the entire userName is used
		/// i.e 'keyName' [name of the key, which is to be retrieved]
		/// is unanimous
		/// 'valueName' [name of the value, which is to be written]
		/// is unanimous
		/// 'value' [data]
		/// </summary>
		/// <param name="iKeyName">, ipdkey under which the given valueName resides</param>
		/// <param name="iValueName">, ipdvalue of the valueName, which is to be written into the key</param>
		/// <param name="iValue">, ipdvalue of valueName</param>
		void writeGlobalData(String iKeyName, String iValueName, String iValue);
	}
}
