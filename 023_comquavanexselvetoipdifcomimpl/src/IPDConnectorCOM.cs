namespace com.quavanex.selveto.ipdifcomimpl
{
    using System;
    using System.Runtime.InteropServices;

	using EPCONFIGFACTORYCACHELib;
	using EPPOOLINGSERVERLib;
	using ERGOPLANDOIMPLLib;

	using IPDSERVERLib;

	using com.quavanex.pprgenericws;

    using com.quavanex.selveto.ipdif;
    using com.quavanex.selveto.pprwebbrowser.util;
    using com.quavanex.selveto.pprwebbrowser.exception;


	/// 	<summary> * 
	/// 	  * This class represents a implementation of the COM version for
	/// 	  * the IPDConnector-Interface.
	/// 	  * 
	/// 	  * @version 1.0
	/// 	  * @see pprwebbrowser.IPDInterface.IPDConnector  </summary>
	/// 	<remarks>
	/// 	Created 15.12.98  </remarks>
	public partial class IPDConnectorCOM : IPDBasicImplCOM , IPDConnector
	{
		private IPDLogin _ipdLogin;
        private IPDConfigFactory _configFactory;
        private string _configName;
        private IPDQuery _query;
        private com.quavanex.selveto.ipdif.IPDBaseDataObject myProjectRoot;
        private com.quavanex.selveto.ipdif.IPDBaseDataObject myArchivRoot;
        private com.quavanex.selveto.ipdif.IPDBaseDataObject mySysEleRoot;
        private IEP_SessionDataIOEx myObjectStorageRoot = null;
        private WebServicePerformance _performance;
        private IPDServerCOM _ipdServer;

        //constants
        private const string PREFIX_POETID 		= "$id$";
        private const string DEFAULT_TABLE		="dodefaultimpl";

        /// <summary>
        /// Always false, so the 32-character search for an lcaoid in findBdoById never runs.
        /// </summary>
        private static readonly bool SEARCH_FOR_LCAOID = false;


        //-----------------------------------------------------------------------
        /// 	<summary> * Getter method to fetch the instance of the WebServicePerformance
        /// 	  * object.
        /// 	  * 
        /// 	  *  </summary>
        /// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConnector.getPerfo">
        /// 	</seealso>
        /// 	<remarks>
        /// 	Created 26.11.2001  </remarks>
        public virtual WebServicePerformance getPerfo()
        {
            return _performance;
        } // getPerfo()

        //-----------------------------------------------------------------------
        /// 	<summary> * Returns the $ID$ key of the running session.
        /// 	  *  </summary>
        /// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConnector.getClientId">
        /// 	</seealso>
        /// 	<remarks>
        /// 	Created 15.12.98  </remarks>
        public virtual int getClientId()
        {
			return getClientID();
        } //getClientId()

        //-----------------------------------------------------------------------
        /// 	<summary> * 
        /// 	  *  </summary>
        /// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConnector.getProjectRoot">
        /// 	</seealso>
        /// 	<remarks>
        /// 	Created 23.02.99  </remarks>
        public virtual IPDBaseDataObject getProjectRoot()
        {
            return myProjectRoot;
        } //getProjectRoot()

        //-----------------------------------------------------------------------
        /// 	<summary> * 
        /// 	  *  </summary>
        /// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConnector.getArchivRoot">
        /// 	</seealso>
        /// 	<remarks>
        /// 	Created 23.02.99  </remarks>
        public virtual IPDBaseDataObject getArchivRoot()
        {
            return myArchivRoot;
        } //getArchivRoot()

        //-----------------------------------------------------------------------
        /// 	<summary> * 
        /// 	  *  </summary>
        /// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConnector.getSystemElementsRoot">
        /// 	</seealso>
        /// 	<remarks>
        /// 	Created 02.02.2000  </remarks>
        public virtual IPDBaseDataObject getSystemElementsRoot()
        {
            return mySysEleRoot;
        } //getSystemElementsRoot()

        //-----------------------------------------------------------------------
        /// 	<summary> * 
        /// 	  *  </summary>
        /// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConnector.getObjectStorageRoot">
        /// 	</seealso>
        /// 	<remarks>
        /// 	Created 02.02.2000  </remarks>
        public virtual IPDBaseDataObject getObjectStorageRoot()
        {
            // Returns null in every case, even though myObjectStorageRoot is a separate field.
            return null;
        } //getObjectStorageRoot()

        //-----------------------------------------------------------------------
        /// 	<summary> * 
        /// 	  *  </summary>
        /// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConnector.getQuery">
        /// 	</seealso>
        /// 	<remarks>
        /// 	Created 23.02.99  </remarks>
        public virtual IPDQuery getQuery()
        {
            return _query;
        } //getQuery()

        //-----------------------------------------------------------------------
        /// 	<summary> * 
        /// 	  *  </summary>
        /// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConnector.getConfigFactory">
        /// 	</seealso>
        /// 	<remarks>
        /// 	Created 04.01.99  </remarks>
        public virtual IPDConfigFactory getConfigFactory()
        {
            return _configFactory;
        } //getConfigFactory()

        //-----------------------------------------------------------------------
        /// 	<summary> * Get the name of the configuration 'Buch/Order'
        /// 	  *  </summary>
        /// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConnector.getConfigName">
        /// 	</seealso>
        /// 	<remarks>
        /// 	Created 12.04.2002  </remarks>
        public virtual string getConfigName()
        {
            return _configName;
        } //getConfigName()

        //-----------------------------------------------------------------------
        /// 	<summary> * This method should commit the transaction - if an open one exists.
        /// 	  *  </summary>
        /// 	<seealso cref="com.quavanex.selveto.pprwebbrowser.interfaces.IPDConnector.commitTransaction">
        /// 	</seealso>
        /// 	<remarks>
        /// 	Created 08.11.2001  </remarks>
        public virtual void  commitTransaction()
        {
			// The transaction is tied to the project root, so this requires myProjectRoot to be
			// set; after destroy() it fails with a NullReferenceException.
			myProjectRoot.commitTransaction();
        } //commitTransaction()

        //-----------------------------------------------------------------------
        /// 	<summary> * This method should roll back the transaction - if an open one exists.
        /// 	  *  </summary>
        /// 	<seealso cref="com.quavanex.selveto.pprwebbrowser.interfaces.IPDConnector.rollbackTransaction">
        /// 	</seealso>
        /// 	<remarks>
        /// 	Created 08.11.2001  </remarks>
        public virtual void  rollbackTransaction()
        {
			myProjectRoot.rollbackTransaction();
        } //rollbackTransaction()

        //-----------------------------------------------------------------------
        /// 	<summary> * Calls the logout method of the IPDLogin instance associated with
        /// 	  * the current connection. Nulls all instances.
        /// 	  *  </summary>
        /// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConnector.destroy">
        /// 	</seealso>
        /// 	<remarks>
        /// 	Created 15.12.98  </remarks>
        public virtual void destroy()
        {
            // Logout has to come before the fields are cleared, because it needs _ipdLogin. After
            // this call the connector cannot be used again, and a second call to destroy() would
            // hit the null _ipdLogin.
            _ipdLogin.logout(getClientID());
            
			myProjectRoot = null;

			_query = null;
            _configFactory = null;
            _ipdLogin = null;
        }//destroy()

	   

        //-----------------------------------------------------------------------
        public virtual IPDBaseDataObject findBdoById(String objectId)
        {
            // Each ID form below is tested in turn and a later match replaces result. For example,
            // a 36-character ID that starts with "+" is resolved by both searches, and the VPM
            // instance lookup result wins.
            IPDBaseDataObject result = null;
            bool optimized = false;
            // Optimization for the (special case of) the root bdos
            if (objectId.Equals("projectroot"))
            {
                result = getProjectRoot();
            }
            else if (objectId.Equals("archivroot"))
            {
                result = getArchivRoot();
            }
            else if (objectId.Equals("systemelementsroot"))
            {
                result = getSystemElementsRoot();
            }
            else
            {
                // Special case of the data objects where the watcher ids are passed
                // - ids such as $id$(dyn_memberinstance000021), (eg on the carrier bdos in the resource window)
                if (result == null && objectId.StartsWith(PREFIX_POETID) && objectId.LastIndexOf(")") == objectId.Length - 1)
                {
                    // Query the GlobalPOE_Query find the data object by Poet Object Id (PPRPK-2237)
                    try
                    {
                        result = _query.getObjectById(objectId);
                    }
                    catch (PPRIPDException e)
                    {
                        // the server's "no such object" (0x8004082D) leaves the result empty, reported below as not found
                        if (e.getCode() != unchecked((int)0x8004082D))
                            throw;
                    }
                    // Setting optimized records that a specific lookup ran, which turns off the
                    // lcaoid fallback below.
                    optimized = true;
                }
                // Special case of the data objects where the primary keys are passed
                // - ids such as 592ae9d8-5431-3000-2005-04cf5a61b144 (eg on the carrier bdos in the resource window, on the GW)
                if (objectId.Length == 36)
                {
                    // Query the GlobalPOE_Query find the data object by Poet Persistent Id (PPRPK-2347)
                    result = _query.getObjectById(objectId, DEFAULT_TABLE);
                    optimized = true;
                }
                // Special case of the data objects where the VPM ids are passed
                // - ids such as +erxoloxdxoloxexd0xdaoaxdaolxgoemxgxolxaxdloxexdoxaolxeoaxdxoamd0eaxdaodaxcovcxdxdd (eg from PDM Search, on the GW)
                if (objectId.StartsWith("+"))
                {
                    result = findBdoByVpmInstanceId(_query, objectId);
                    optimized = true;
                }
                // The fallback runs only when no earlier ID form matched and the flag is on; the
                // flag is false, so it never runs.
                if (optimized == false && SEARCH_FOR_LCAOID && objectId.Length == 32)
                    result = findBdoByVpmId(_query, objectId);
                // None of the special-case lookups gives null back to the caller: a missing object
                // is reported as PPRIPDObjectNotFoundException. Only the three fixed root names
                // can return null, when that root was never set.
                if (result == null)
                {
                    throw new PPRIPDObjectNotFoundException(objectId);
                }
            }
            return result;
        } //findBdoById

        //-----------------------------------------------------------------------
        public virtual IPDBaseDataObject findBdoById(Identifier anIdentifier)
        {
            IPDBaseDataObject result = null;
            string objectId = null;
            try {
                // The identifier's bytes are decoded as ISO-8859-1, so each byte maps to exactly
                // one character. An unsupported encoding gives an ArgumentException, which becomes
                // a null result, but an object that is not found still throws.
                objectId = System.Text.Encoding.GetEncoding("ISO-8859-1").GetString((byte[])(Array)anIdentifier.getIdentifier());
                result = findBdoById(objectId);
            } 
            catch (ArgumentException) 
            {
                result = null;
            }
            return result;
        } //findBdoById


        //-----------------------------------------------------------------------
        public virtual java.util.Vector findParents(string iID)
        {
			IPDBaseDataObject bdo = findBdoById(iID);
			return findParents(bdo);
        } // findParents

        //-----------------------------------------------------------------------
        public virtual java.util.Vector findParents(IPDBaseDataObject iChild)
        {
            java.util.Vector result = new java.util.Vector();

            if (iChild != null)
            {
                string typeName = iChild.getTypeName();
                // A relationship node is replaced by its target, so the parents found are those of
                // the real object and not of the node itself.
                if (typeName.Equals("relationship_nodes"))
                    iChild = (IPDBaseDataObject)iChild.getAttribute("relationobjecttarget");

                IPDQuery query = getNewQuery();
                query.resetSearch(0);
                query.setSearchTable("relationship_nodes");
                // Searches for every relationship node that points at the child; the source of
                // each node is a parent.
                query.setSearchAttribute("relationobjecttarget", IPDQuery_Fields.SO_Equal, iChild, IPDQuery_Fields.SC_NoCatenation);
                java.util.Enumeration nodes = query.getSearchResult();

                if (nodes.hasMoreElements())
                {
                    while (nodes.hasMoreElements())
                    {
                        IPDBaseDataObject bdo = (IPDBaseDataObject)nodes.nextElement();
                        bdo = (IPDBaseDataObject)bdo.getAttribute("relationobjectsource");
                        // Nodes that have no source are skipped, so the result can have fewer
                        // entries than the search found.
                        if (bdo != null)
                            result.addElement(bdo);
                    } //while()
                }
                else
                {
                    // if the object has no parent, it could be an operation for relations
                    if (iChild.isDerivedFromClass2("XDOErgoCompOrg") != 0)
                    {
                        result.addElement(iChild.getAttribute("ergoproject"));
                    }
                }
            } //if()
            return result;
        } // findParents

        //-----------------------------------------------------------------------
        public virtual java.util.Vector findParents(Identifier iID)
        {
            java.util.Vector result= null;
            string objectId = null;
            try 
            {
                // Decoded in the same way as in findBdoById(Identifier). An ArgumentException
                // gives null here, not an empty Vector.
                objectId = System.Text.Encoding.GetEncoding("ISO-8859-1").GetString((byte[])(Array)iID.getIdentifier());
                result = findParents(objectId);
            } 
            catch (ArgumentException) 
            {
                result = null;
            }
             
        
            return result;
        } // findParents


        //-----------------------------------------------------------------------
        public virtual string getLcaUserName(string iIPDUsername)
        {
            IPDBaseDataObject result = null;
            string username = "";
            com.quavanex.selveto.ipdif.IPDQuery query = this.getNewQuery();
            query.resetSearch(0);
            query.setSearchTable("singleuser");
            query.setSearchAttribute("nameshort", IPDQuery_Fields.SO_Equal, iIPDUsername, IPDQuery_Fields.SC_NoCatenation);
            java.util.Enumeration users = query.getSearchResult();
            // Exactly one user has to match. No match and more than one match both throw, so the
            // caller never gets an ambiguous user ID.
            if (users.hasMoreElements())
            {
                while (users.hasMoreElements())
                {
                    result = (com.quavanex.selveto.ipdif.IPDBaseDataObject) users.nextElement();
                    // At the first element, further elements mean the match is ambiguous, so the
                    // loop either ends or throws on its first pass.
                    if (!users.hasMoreElements())
                        username = (string)result.getAttribute("lcauserid");
                    else
                        throw new PPRIPDObjectNotFoundException("Multiple user objects found. User name was "+iIPDUsername);
                } //while()
            }
            else
                throw new PPRIPDObjectNotFoundException("User object not found. User name was "+iIPDUsername);
                      
            return username;
        } // getLcaUserName

        //-----------------------------------------------------------------------
        /// 	<summary> * Returns a IPDQuery object.
        /// 	  * 
        /// 	  * @return	IPDQuery
        /// 	  * @exception	PPRIPDNoServerException  </summary>
        /// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConnector.getNewQuery">
        /// 	</seealso>
        /// 	<remarks>
        /// 	Created 14.01.99  </remarks>
        public virtual IPDQuery getNewQuery()
        {
		    // Each call builds a new query object on the server. That keeps earlier search state
		    // separate, unlike the shared _query field.
		    uint dwFlags = 0;
			Guid ergoPlanComIid;
			tagComObjectParam ergoPlanComComParam = new tagComObjectParam();
			IEP_Query query = null;

		    // The server class ID is looked up by its ProgID for each call.
		    ergoPlanComIid =(Guid) getServerClassId("ErgoplanDOImpl.EPGenericQuery");
			ergoPlanComComParam.bstrParamName = "";
			ergoPlanComComParam.varValue = "";
			query = (IEP_Query)_ipdServer.getComObject(getClientID(), ergoPlanComIid, dwFlags, ergoPlanComComParam);

            return new IPDQueryCOM(getClientID(),query);
        } //getNewQuery()

        //-----------------------------------------------------------------------
        public virtual java.util.Enumeration findBdoEnumByVpmId(IPDQuery query, string vpmId)
        {
			query.resetSearch(0);
			query.setSearchTable("ergocompbase");
			// The VPM ID is upper-cased before the search, so callers may pass it in any case.
			// Operator 9 is passed to setSearchAttribute as it stands.
			query.setSearchAttribute("lcaoid", IPDQuery_Fields.SO_Equal | IPDQuery_Fields.SO_CaseSensitive, vpmId.ToUpper(), IPDQuery_Fields.SC_NoCatenation);
			return query.getSearchResult();
        }

        //-----------------------------------------------------------------------
        /// <summary>This method is an important feature for the DETAIL WINDOW
        /// </summary>
        /// <remarks>Created 13.02.09</remarks>
        public virtual java.util.Enumeration findBdoEnumByVpmInstanceId(IPDQuery query, string vpmId)
        {
			// Removes the leading "+" and lower-cases the rest, so "+AbC" is searched as "abc".
			string instanceId = vpmId.Substring("+".Length).ToLower();
			query.resetSearch(0);
			query.setSearchTable("ergocompbase");
			query.setSearchAttribute("vpm_instanceid1", IPDQuery_Fields.SO_Equal | IPDQuery_Fields.SO_CaseSensitive, instanceId, IPDQuery_Fields.SC_NoCatenation);
			return query.getSearchResult();
        }



		//-----------------------------------------------------------------------
        public virtual IPDBaseDataObject findBdoByVpmId(IPDQuery query, String vpmId)
        {
            IPDBaseDataObject result = null;
            java.util.Enumeration objEnum = findBdoEnumByVpmId(query, vpmId);
            if (objEnum.hasMoreElements())
            {
                result = (IPDBaseDataObject) objEnum.nextElement();
                // An ambiguous match gives null instead of picking one object. The caller cannot
                // tell this apart from no match at all.
                if (objEnum.hasMoreElements())
                    result = null;
            }
            return result;
        } // findBdoByVpmId


        //-----------------------------------------------------------------------
        /// <summary>This method is an important feature for the DETAIL WINDOW
        /// </summary>
        /// <remarks>Created 13.02.09</remarks>
        public virtual IPDBaseDataObject findBdoByVpmInstanceId(IPDQuery query, String vpmId)
        {
            IPDBaseDataObject result = null;
            java.util.Enumeration objEnum = findBdoEnumByVpmInstanceId(query, vpmId);
            if (objEnum.hasMoreElements())
            {
                result = (IPDBaseDataObject) objEnum.nextElement();
                // As in findBdoByVpmId, two or more hits give null. findBdoById then reports that
                // as not found.
                if (objEnum.hasMoreElements())
                    result = null;
            }
            return result;
        } // findBdoByVpmInstanceId
        

        //-----------------------------------------------------------------------
		public virtual IPDBaseDataObject findBdoByActionId(string ActionId)
        {
            IPDBaseDataObject result = null;
            // This uses the shared _query, so it resets any search in progress on that object.
            // Calls that overlap on the same connector will interfere with each other.
            _query.resetSearch(0);
            _query.setSearchTable("changeorder");
            _query.setSearchAttribute("lcaactionid", IPDQuery_Fields.SO_Equal, ActionId, IPDQuery_Fields.SC_NoCatenation);
            java.util.Enumeration objEnum = _query.getSearchResult();
            if (objEnum.hasMoreElements())
            {
                result = (IPDBaseDataObject)objEnum.nextElement();
                if (objEnum.hasMoreElements())
                    result = null;
            }
            return result;
        } // findBdoByActionId


        //--------------------------------------------------------------------
        public virtual java.util.Vector updateObjectLocks
            (java.util.Vector lockdata, java.util.Vector oNewLockState)
        {
            return _ipdServer.updateObjectLocks(getClientID(), lockdata, oNewLockState);
        }

        /// 	<summary> * nextValidElem(java.util.StringTokenizer)
        /// 	  * 
        /// 	  * Description: copied from <theProjectName>/java/Hyperwrap/GenericQuery.java
        /// 	  * 
        /// 	  * Arguments: Stringtokenizer st
        /// 	  * 
        /// 	  * Returns: returns the next valid element from st that is not empty and null else
        /// 	  * 
        /// 	  * Called by: setRestrictionSQLQuery(java.lang.Object, java.lang.String, java.lang.Object)
        /// 	  * 
        /// 	  *  </summary>
        private string nextValidElem(java.util.StringTokenizer st)
        {
            string s="";
            // Skips empty tokens. For example, tokens "", "", "AND" give "AND". If only empty
            // tokens remain, the result is null.
            while (s.Equals("") && st.hasMoreElements())
            {
                s = (string)st.nextElement();
            }
            if (s.Equals(""))
                s=null;
            return s;
        }
        
        /// 	<summary> * numOperator(java.lang.String)
        /// 	  * 
        /// 	  * Description: copied from <theProjectName>/java/Hyperwrap/GenericQuery.java
        /// 	  * 
        /// 	  * Arguments: String elem
        /// 	  * 
        /// 	  * Returns: returns the number representation of a logical operator
        /// 	  * 
        /// 	  * Called by: setRestrictionSQLQuery(java.lang.Object, java.lang.String, java.lang.Object)
        /// 	  * 
        /// 	  *  </summary>
        private int numOperator(string elem)
        {
            int result=0;
            if (elem != null)
            {
                // Comparison operators map to the numbers 1 to 6. An unknown operator or null
                // gives 0.
                if (elem.Equals("="))
                    result=IPDQuery_Fields.SO_Equal;
                else if (elem.Equals("!="))
                    result=IPDQuery_Fields.SO_NotEqual;
                else if (elem.Equals("<"))
                    result=IPDQuery_Fields.SO_LessThan;
                else if (elem.Equals("<="))
                    result=IPDQuery_Fields.SO_LessThanOrEqual;
                else if (elem.Equals(">"))
                    result=IPDQuery_Fields.SO_GreaterThan;
                else if (elem.Equals(">="))
                    result=IPDQuery_Fields.SO_GreaterThanOrEqual;
            }
            else
                result=0;
            return result;
        }
        
        /// 	<summary> * numCatenation(java.lang.String)
        /// 	  * 
        /// 	  * Description: copied from <theProjectName>/java/Hyperwrap/GenericQuery.java
        /// 	  * 
        /// 	  * Arguments: String elem
        /// 	  * 
        /// 	  * Returns: returns the number representation of a logical catenation
        /// 	  * 
        /// 	  * Called by: setRestrictionSQLQuery(java.lang.Object, java.lang.String, java.lang.Object)
        /// 	  * 
        /// 	  *  </summary>
        private int numCatenation(string elem)
        {
            int result=0;
            if (elem != null)
            {
                // AND and OR are 1 and 2, the brackets are 4 and 8, and XOR is 16. Unknown text or
                // null gives 0.
                if (elem.Equals("AND"))
                    result=IPDQuery_Fields.SC_And;
                else if (elem.Equals("OR"))
                    result=IPDQuery_Fields.SC_Or;
                else if (elem.Equals("("))
                    result=IPDQuery_Fields.SC_OpenBracket;
                else if (elem.Equals(")"))
                    result=IPDQuery_Fields.SC_CloseBracket;
                else if (elem.Equals("XOR"))
                    result=IPDQuery_Fields.SC_ExclusiveOr;
            }
            else
                result=0;
            return result;
        }

        //-----------------------------------------------------------------------
        public virtual bool isComObject(Object iObject)
        {
            bool result = (iObject is com.quavanex.selveto.ipdif.IPDBaseDataObject);
            if (!result)
                result = (iObject is EPCONFIGFACTORYCACHELib.IEP_BaseDataObject);
            return result;
        } // isComObject

        //-----------------------------------------------------------------------
        /// <summary> * returns the ComId of an object in case isComObject
        /// 	  *  </summary>
        public virtual string getComId(Object iObject)
        {
			if (isComObject(iObject)) 
			{
				// An IPDBaseDataObject wrapper gives its id directly; a raw IEP_BaseDataObject is
				// wrapped first.
				if (iObject is com.quavanex.selveto.ipdif.IPDBaseDataObject)
					return ((com.quavanex.selveto.ipdif.IPDBaseDataObject)iObject).getId();
				IPDBaseDataObject dataObj = new IPDBaseDataObjectCOM(getClientID(),(EPCONFIGFACTORYCACHELib.IEP_BaseDataObject)iObject);
				return dataObj.getId();
			}
			else 
            {
                // Objects that are not COM objects give an empty string, not null.
                return "";
            }
        } // getComId


        //-----------------------------------------------------------------------
		public virtual void writeGlobalData (string iKeyName, string iValueName, string iValue) 
		{
            long queryStartTime = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_SessionDataIOEx.WriteData");
			
			bool queryExecutionSuccessful = true;
			
			// There is no catch block, so COM errors reach the caller without being wrapped and
			// are timed as successful. myObjectStorageRoot is never assigned in this code, so this
			// call needs it to be set elsewhere first.
			try
			{
				myObjectStorageRoot.WriteData(iKeyName,iValueName,iValue);
			}
			finally
			{
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(),queryStartTime,queryExecutionSuccessful);
			}
		} //writeGlobalData

    } // IPDConnectorCOM
}
