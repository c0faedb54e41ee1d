/*
 * Imports change orders read from an XML file into a database reached through a COM client, using
 * one shared instance of this class. Connect builds the client, authenticates it, gets a client id
 * and fetches the project root, archive root and a generic query object. Parse streams the XML
 * into the change-order and part-instance caches and builds the calc model id. Import then finds
 * the project and calc model, matches or creates change-order objects, links part instances and
 * child change orders, and commits. The Find methods all reuse one query object, and Terminate
 * commits and disconnects.
 */
using System;
using System.IO;
using System.Collections.Generic;
using COXMLReader;
using COImport;
using COSettings;
using EPIPDCLIENTLib;
using ERGOPLANDOIMPLLib;
using PPRCoAuxiliaryLib;


namespace COImportManager
{
    /// <summary>
    /// Holds the connection and the "current" project, calc model and XML file as instance state.
    /// Parse, Import and the Find methods read and overwrite this state, so one import at a time
    /// runs through the single instance.
    /// </summary>
    public sealed class COImportManager
    {
        // Singleton
        public static COImportManager Instance
        {
            get
            {
                // Reads the field of the nested holder class, which creates the one instance.
                return COImportManagerInstance.m_instance;
            }
        }

        /// <summary>
        /// Only logs. It returns false only when the singleton instance is missing.
        /// </summary>
        public bool Initialize()
        {
            if (Instance == null)
            {
                return false;
            }

            COLogger.Instance.Log("COImportManager initialized.");

            return true;
        }

        /// <summary>
        /// Commits outstanding transactions before unregistering the client id and disconnecting,
        /// so pending changes are written while the connection still exists. m_ipdClient is null
        /// afterwards, so Connect must run again before any method that uses the client.
        /// </summary>
        public void Terminate()
        {
            if (Instance == null)
            {
                return;
            }

            COLogger.Instance.Log("Commiting all changes.");

            m_ipdClient.CommitAllTransactions();

            COLogger.Instance.Log("Disconnecting from Manufacturing Hub database.");

            m_ipdClient.UnregisterClientId(m_clientId);
            m_ipdClient.Disconnect();
            m_ipdClient = null;

            m_connected = false;

            COLogger.Instance.Log("COImportManager finalized.");
        }

        /// <summary>
        /// Uses the user name and password held by the settings manager.
        /// </summary>
        public bool Connect()
        {
            return Connect(COSettingsManager.Instance.UserName, COSettingsManager.Instance.Password);
        }

        /// <summary>
        /// Each call creates a new client. Three guarded steps run in order: probe authentication,
        /// set the authentication id, and obtain a client id. A failing step logs a warning and
        /// returns false. The method returns true only when the client id is positive. An exception
        /// while fetching the root objects is logged but does not change the result, so the roots
        /// and the query may still be null afterwards.
        /// </summary>
        public bool Connect(string username, string password)
        {
            if (Instance == null)
            {
                return false;
            }

            m_ipdClient = new EPIPDClientClass();

            m_ipdClient.SetLoginInfo(username, password);

            COLogger.Instance.Log("Connecting to Manufacturing Hub database.");

            try
            {
                // The returned value is not read. Only whether the call throws decides whether
                // connecting goes on.
                m_ipdClient.IsClientModuleAuthenticationEnabled();
            }
            catch
            {
                string msg = "Client is not authorized to connect to Manufacturing Hub database.";
                COLogger.Instance.Warning(msg);
                return false;
            }

            try
            {
                PPRCoAuxiliary aux = new PPRCoAuxiliary();
                // The signature from the auxiliary component becomes the client's authentication
                // id before a client id is requested.
                m_ipdClient.SetClientModuleAuthenticationId(aux.GetSignature());
            }
            catch
            {
                string msg = "Could not authorize the client connection to Manufacturing Hub database.";
                COLogger.Instance.Warning(msg);
                return false;
            }

            try
            {
                // This id is passed to every server object request below and to UnregisterClientId
                // in Terminate.
                m_clientId = m_ipdClient.GetNewClientId();
            }
            catch
            {
                string msg = "Could not connect to Manufacturing Hub database or login aborted.";
                COLogger.Instance.Warning(msg);
                return false;
            }

            // The out arguments overwrite this method's own parameters. The caller's strings are
            // not affected.
            m_ipdClient.GetUserInfo(out username, out password);

            // A zero or negative id leaves m_connected false, so the method returns false without
            // fetching any root objects.
            if (m_clientId > 0)
            {
                m_connected = true;

                m_ipdSDM = m_ipdClient.GetSessionDataMng();

                object res;
                if (m_ipdSDM != null)
                {
                    // Requests the existing boolean session value stored under the
                    // KeyBase/KeyBatchTransaction pair. This is skipped when the client returned
                    // no session data manager.
                    m_ipdSDM.GetData(KeyBase, KeyBatchTransaction, (ushort)SESSIONDATATYPE.SDT_bool, out res, SESSIONDATATYPE.SDT_ExistingValue);
                }

                COLogger.Instance.Log("Retrieving root objects (archive root, project root, query).");

                // All three server objects come from the same client id. If one request throws,
                // the ones after it are not tried and keep their previous values.
                try
                {
                    m_archiveRoot = (IEP_BaseDataObject)m_ipdClient.GetServerCOMObjectSlowByProgId(m_clientId, "ERGOPLANDOIMPL.DOArchivRoot");
                    m_projectRoot = (IEP_BaseDataObject)m_ipdClient.GetServerCOMObjectSlowByProgId(m_clientId, "ERGOPLANDOIMPL.DOProjectRoot");
                    m_query = (IEP_Query)m_ipdClient.GetServerCOMObjectSlowByProgId(m_clientId, "ERGOPLANDOIMPL.EPGenericQuery");
                }
                catch (Exception ex)
                {
                    string msg = "Exception '" + ex.Message + "' occured during Connect(...).";
                    COLogger.Instance.CriticalError(msg);
                }
            }

            return m_connected;
        }

        /// <summary>
        /// These accessors return the stored references as they are. Each stays null until Connect,
        /// a Set method with check, a Find method or Import fills it.
        /// </summary>
        public IEPIPDClient GetClient()
        {
            return m_ipdClient;
        }

        public int GetClientId()
        {
            return m_clientId;
        }

        public bool IsClientConnected()
        {
            return m_connected;
        }

        public IEP_Query GetQuery()
        {
            return m_query;
        }

        public IEP_BaseDataObject GetProjectRoot()
        {
            return m_projectRoot;
        }

        public IEP_BaseDataObject GetArchiveRoot()
        {
            return m_archiveRoot;
        }

        /// <summary>
        /// Set by SetProjectId with check, by a unique match in FindProject, or by Import.
        /// </summary>
        public IEP_BaseDataObject GetProject()
        {
            return m_currentProject;
        }

        /// <summary>
        /// Set by SetCalcModelId with check, by a unique match in FindCalcModel, or by Import.
        /// Parse clears it.
        /// </summary>
        public IEP_BaseDataObject GetCalcModel()
        {
            return m_currentCalcModel;
        }

        public IEP_BaseDataObject[] GetProjects()
        {
            return null;
        }

        public IEP_BaseDataObject[] GetCalcModels(string domain)
        {
            return null;
        }

        /// <summary>
        /// The id is stored even when the check fails. With check false, nothing is looked up and
        /// the call returns true, so an unknown project only surfaces later, when Import searches
        /// for it.
        /// </summary>
        public bool SetProjectId(string projectId, bool check)
        {
            m_currentProjectId = projectId;

            if (check)
            {
                m_currentProject = FindProject(m_currentProjectId);
                if (m_currentProject == null)
                {
                    string msg = "Project '" + m_currentProjectId + "' not found.";
                    COLogger.Instance.FatalError(msg);
                    return false;
                }

                return true;
            }

            return true;
        }

        /// <summary>
        /// With check true, FindCalcModel runs. If a project is already current, the search is
        /// limited to that project. A unique match also replaces the stored id with the object's
        /// stored nameshort. A later Parse overwrites the id again and clears the calc model
        /// object.
        /// </summary>
        public bool SetCalcModelId(string calcModelId, bool check)
        {
            m_currentCalcModelId = calcModelId;

            if (check)
            {
                m_currentCalcModel = FindCalcModel(m_currentCalcModelId);
                if (m_currentCalcModel == null)
                {
                    string msg;
                    if (m_foundPRCEnvTable)
                    {
                        msg = "Calc model '" + m_currentCalcModelId + "' not found.";
                    }
                    else
                    {
                        msg = "Calc model '" + m_currentCalcModelId + "' not found.";
                    }
                    COLogger.Instance.FatalError(msg);
                    return false;
                }

                return true;
            }

            return true;
        }

        /// <summary>
        /// Only the check tests that the path exists. The path is stored whether or not the file is
        /// found.
        /// </summary>
        public bool SetXMLFile(string xmlFile, bool check)
        {
            m_xmlFile = xmlFile;

            if (check)
            {
                if (!File.Exists(m_xmlFile))
                {
                    string msg = "XML file '" + m_xmlFile + "' not found.";
                    COLogger.Instance.FatalError(msg);
                    return false;
                }

                return true;
            }

            return true;
        }

        /// <summary>
        /// Searches the ergoproject table for nameshort equal to projectId. It returns null when
        /// there is no query, no result set or no match. If more than one project matches, it
        /// returns the first with a warning but leaves m_currentProject unchanged. Only a unique
        /// match becomes the current project.
        /// </summary>
        public IEP_BaseDataObject FindProject(string projectId)
        {
            if (m_query == null)
            {
                return null;
            }

            int count = m_projectRoot.GetListCount(ProjectClassName);
            count++;

            // m_query is shared by every search method, so each search starts by clearing earlier
            // criteria and selecting its table.
            m_query.ResetSearch((int)SearchConcatenation.SC_NoCatenation);
            m_query.SetSearchTable(ProjectClassName);

            string keyName = "nameshort";
            string keyValue = projectId;
            // A lone criterion is passed SC_NoCatenation because no criterion follows it.
            m_query.SetSearchAttribute(keyName, (uint)EP_ATTRIBUTE_TYPE.AT_String, keyValue, (ushort)SearchConcatenation.SC_NoCatenation);

            IEnumBaseDataObject results = m_query.GetSearchResult();
            if (results == null)
            {
                return null;
            }

            IEP_BaseDataObject token = results.GetSingleNext();
            if (token == null)
            {
                return null;
            }

            // Reading one more result is enough to detect an ambiguous match. The rest of the
            // enumerator is not read.
            IEP_BaseDataObject nextToken = results.GetSingleNext();
            if (nextToken != null)
            {
                string msg = "More than one project with '" + keyName + "'='" + projectId + "' found.";
                COLogger.Instance.Warning(msg);
                return token;
            }

            m_currentProject = token;
            return m_currentProject;
        }

        /// <summary>
        /// Passes an empty project attribute, so the search is not limited to the current project.
        /// </summary>
        public IEP_BaseDataObject FindObject(string searchType, string searchAttr, string enoviaId)
        {
            return FindObject(searchType, searchAttr, enoviaId, "");
        }

        /// <summary>
        /// Matches searchAttr against the given string. When projectAttr is non-empty, it also
        /// requires projectAttr to reference the current project, and the first criterion is then
        /// joined with SC_And. Unlike FindProject, a duplicate match is a critical error and
        /// returns null. m_query is used without a null check, so Connect must have succeeded
        /// first.
        /// </summary>
        public IEP_BaseDataObject FindObject(string searchType, string searchAttr, string enoviaId, string projectAttr)
        {
            if (searchType == "" || enoviaId == "")
            {
                return null;
            }

            m_query.ResetSearch((int)SearchConcatenation.SC_NoCatenation);
            m_query.SetSearchTable(searchType);

            string keyName = searchAttr;
            string keyValue = enoviaId;
            if (projectAttr != "")
            {
                m_query.SetSearchAttribute(keyName, (uint)EP_ATTRIBUTE_TYPE.AT_String, keyValue, (ushort)SearchConcatenation.SC_And);
                m_query.SetSearchAttribute(projectAttr, (uint)EP_ATTRIBUTE_TYPE.AT_DataBase, m_currentProject, (ushort)SearchConcatenation.SC_NoCatenation);
            }
            else
            {
                m_query.SetSearchAttribute(keyName, (uint)EP_ATTRIBUTE_TYPE.AT_String, keyValue, (ushort)SearchConcatenation.SC_NoCatenation);
            }

            IEnumBaseDataObject results = m_query.GetSearchResult();
            if (results == null)
            {
                return null;
            }

            IEP_BaseDataObject token = results.GetSingleNext();
            if (token == null)
            {
                return null;
            }

            IEP_BaseDataObject nextToken = results.GetSingleNext();
            if (nextToken != null)
            {
                string projectString = m_currentProject.ToString();
                string msg = "More than one '" + searchType + "' object with '" + keyName + "'='" + enoviaId + "' was found in project '" + projectString + "'.";
                COLogger.Instance.CriticalError(msg);
                return null;
            }

            return token;
        }

        /// <summary>
        /// searchCriteria is a flat array of alternating attribute names and values, read along its
        /// first dimension. Every criterion is joined with And, and the last one limits the search
        /// to the current project. A duplicate match logs a critical error and returns null.
        /// </summary>
        public IEP_BaseDataObject FindObject(string searchType, Array searchCriteria)
        {
            if (searchType == "")
            {
                return null;
            }

            // Integer division drops an unpaired trailing element. For example, 5 elements give 2
            // pairs, using indices 0 to 3 and ignoring index 4. Fewer than 2 elements give 0 pairs
            // and the method returns null before touching the query.
            int nSearchPairs = searchCriteria.GetLength(0) / 2;
            if (nSearchPairs <= 0)
            {
                return null;
            }

            m_query.ResetSearch((int)SearchConcatenation.SC_NoCatenation);
            m_query.SetSearchTable(searchType);

            for (int nSearchPair = 0; nSearchPair < nSearchPairs; nSearchPair++)
            {
                // Even indices hold attribute names (converted with ToString) and odd indices hold
                // the values passed to the query unchanged.
                string searchAttrib = searchCriteria.GetValue(nSearchPair * 2).ToString();
                object searchValue = searchCriteria.GetValue((nSearchPair * 2) + 1);

                // Criteria are added with a raw 0 value for the attribute type and joined with
                // And, unlike the typed calls in the other Find methods. The project
                // restriction is then appended as the final attribute.
                m_query.SetSearchAttribute(searchAttrib, 0, searchValue, (ushort)SearchConcatenation.SC_And);
            }

            m_query.SetSearchAttribute(ProjectClassName, 0, m_currentProject, (ushort)SearchConcatenation.SC_NoCatenation);

            IEnumBaseDataObject results = m_query.GetSearchResult();
            if (results == null)
            {
                return null;
            }

            IEP_BaseDataObject token = results.GetSingleNext();
            if (token == null)
            {
                return null;
            }

            IEP_BaseDataObject nextToken = results.GetSingleNext();
            if (nextToken != null)
            {
                string msg = "More than one '" + searchType + "' object matching the search criteria was found.";
                COLogger.Instance.CriticalError(msg);
                return null;
            }

            return token;
        }

        /// <summary>
        /// Looks up a change order by externalid, limited to objects whose dodefaultimpl references
        /// the current project. Import calls this for each cached change order that has no database
        /// object yet. Null means no match or an ambiguous match, and an ambiguous match is also
        /// logged as critical.
        /// </summary>
        public IEP_BaseDataObject FindChangeOrder(string enoviaId)
        {
            if (enoviaId == "")
            {
                return null;
            }

            m_query.ResetSearch((int)SearchConcatenation.SC_NoCatenation);
            m_query.SetSearchTable("mfgchangeorder");

            string keyName = "externalid";
            string keyValue = enoviaId;
            m_query.SetSearchAttribute(keyName, (uint)EP_ATTRIBUTE_TYPE.AT_String, keyValue, (ushort)SearchConcatenation.SC_And);
            m_query.SetSearchAttribute("dodefaultimpl", (uint)EP_ATTRIBUTE_TYPE.AT_DataBase, m_currentProject, (ushort)SearchConcatenation.SC_NoCatenation);

            IEnumBaseDataObject results = m_query.GetSearchResult();
            if (results == null)
            {
                return null;
            }

            IEP_BaseDataObject token = results.GetSingleNext();
            if (token == null)
            {
                return null;
            }

            IEP_BaseDataObject nextToken = results.GetSingleNext();
            if (nextToken != null)
            {
                string projectString = m_currentProject.ToString();
                string msg = "More than one change order with '" + keyName + "'='" + enoviaId + "' was found in project '" + projectString + "'.";
                COLogger.Instance.CriticalError(msg);
                return null;
            }

            return token;
        }

        /// <summary>
        /// Note the crossed names: the first argument is matched against vpm_instanceid2 and the
        /// second against vpm_instanceid1. The second criterion is added only when the second
        /// argument is non-empty. The project restriction always comes last. An ambiguous match is
        /// logged and returns null, as in FindChangeOrder.
        /// </summary>
        public IEP_BaseDataObject FindPartInstance(string enoviaId1, string enoviaId2)
        {
            if (enoviaId1 == "")
            {
                return null;
            }

            m_query.ResetSearch((int)SearchConcatenation.SC_NoCatenation);
            m_query.SetSearchTable("ergocompbase");

            string keyName1 = "vpm_instanceid2";
            string keyValue1 = enoviaId1;
            string keyName2 = "vpm_instanceid1";
            string keyValue2 = enoviaId2;
            // The second value is lowercased and given one leading "*": "AbC" becomes "*abc", and
            // "*XY" becomes "*xy" rather than "**xy". The log message below describes this
            // criterion as "ending with" the value.
            if (keyValue2.StartsWith("*"))
            {
                keyValue2 = keyValue2.ToLower();
            }
            else
            {
                keyValue2 = "*" + keyValue2.ToLower();
            }
            
            m_query.SetSearchAttribute(keyName1, (uint)EP_ATTRIBUTE_TYPE.AT_String, keyValue1, (ushort)SearchConcatenation.SC_And);
            if (enoviaId2 != "")
            {
                m_query.SetSearchAttribute(keyName2, (uint)EP_ATTRIBUTE_TYPE.AT_String, keyValue2, (ushort)SearchConcatenation.SC_And);
            }
            // The criterion order is vpm_instanceid2, optionally vpm_instanceid1, then project.
            // Only the last one is passed SC_NoCatenation.
            m_query.SetSearchAttribute(ProjectClassName, (uint)EP_ATTRIBUTE_TYPE.AT_DataBase, m_currentProject, (ushort)SearchConcatenation.SC_NoCatenation);

            IEnumBaseDataObject results = m_query.GetSearchResult();
            if (results == null)
            {
                return null;
            }

            IEP_BaseDataObject token = results.GetSingleNext();
            if (token == null)
            {
                return null;
            }

            IEP_BaseDataObject nextToken = results.GetSingleNext();
            if (nextToken != null)
            {
                string projectString = m_currentProject.ToString();
                string msg;
                if (enoviaId2 != "")
                {
                    msg = "More than one part instance with '" + keyName1 + "'='" + enoviaId1 + "' and '" + keyName2 + "' ending with '" + keyValue2 + "' was found in project '" + projectString + "'.";
                }
                else
                {
                    msg = "More than one part instance with '" + keyName1 + "'='" + enoviaId1 + "' was found in project '" + projectString + "'.";
                }
                COLogger.Instance.CriticalError(msg);
                return null;
            }

            return token;
        }

        /// <summary>
        /// Searches crcalcmodel by nameshort. When a project is current, it also requires the calc
        /// model's externalid to equal the project's GetId(). Several matches give a warning and
        /// return the first without storing it. Only a unique match becomes the current calc model.
        /// </summary>
        public IEP_BaseDataObject FindCalcModel(string calcModelId)
        {
            if (m_query == null)
            {
                return null;
            }

            int count = m_projectRoot.GetListCount("calcmodels");
            count++;

            m_query.ResetSearch((int)SearchConcatenation.SC_NoCatenation);
            m_query.SetSearchTable("crcalcmodel");

            string keyName = "nameshort";
            string keyValue = calcModelId;

            if (m_currentProject != null)
            {
                m_query.SetSearchAttribute(keyName, (uint)EP_ATTRIBUTE_TYPE.AT_String, keyValue, (ushort)SearchConcatenation.SC_And);
                m_query.SetSearchAttribute("externalid", (uint)EP_ATTRIBUTE_TYPE.AT_String, m_currentProject.GetId(), (ushort)SearchConcatenation.SC_NoCatenation);
            }
            else
            {
                m_query.SetSearchAttribute(keyName, (uint)EP_ATTRIBUTE_TYPE.AT_String, keyValue, (ushort)SearchConcatenation.SC_NoCatenation);
            }

            IEnumBaseDataObject results = m_query.GetSearchResult();
            if (results == null)
            {
                return null;
            }

            IEP_BaseDataObject token = results.GetSingleNext();
            if (token == null)
            {
                return null;
            }

            IEP_BaseDataObject nextToken = results.GetSingleNext();
            if (nextToken != null)
            {
                string msg;
                // m_foundPRCEnvTable comes from Parse. Without an environment table, the id
                // contains "_*.", so the message says "matching" rather than "=".
                if (m_foundPRCEnvTable)
                {
                    if (m_currentProject != null)
                    {
                        msg = "More than one calc model with '" + keyName + "'='" + calcModelId + "' found in project '" + m_currentProjectId + "'.";
                    }
                    else
                    {
                        msg = "More than one calc model with '" + keyName + "'='" + calcModelId + "' found.";
                    }
                }
                else
                {
                    if (m_currentProject != null)
                    {
                        msg = "More than one calc model with '" + keyName + "' matching '" + calcModelId + "' found in project '" + m_currentProjectId + "'.";
                    }
                    else
                    {
                        msg = "More than one calc model with '" + keyName + "' matching '" + calcModelId + "' found.";
                    }
                }
                COLogger.Instance.Warning(msg);
                return token;
            }


            m_currentCalcModel = token;
            // The stored id becomes the object's own nameshort. For example, a searched id "R_*.O"
            // whose match is stored as "R_T.O" leaves "R_T.O" as the id in later log messages.
            m_currentCalcModelId = (string)m_currentCalcModel.GetAttribute(keyName);
            return m_currentCalcModel;
        }

        /// <summary>
        /// Fetches an object directly by id through the query. It returns null when the query is
        /// missing, the id is empty, or the lookup throws (the exception is logged).
        /// </summary>
        public IEP_BaseDataObject GetObject(string objectId)
        {
            if (m_query == null)
            {
                return null;
            }

            if (objectId == "")
            {
                return null;
            }

            IEP_BaseDataObject result = null;

            try
            {
                result = (IEP_BaseDataObject)m_query.GetObjectById(objectId);
            }
            catch (Exception ex)
            {
                string msg = "Exception '" + ex.Message + "' occured during fetch of GetObjectById(\"" + objectId + "\").";
                COLogger.Instance.CriticalError(msg);
            }

            return result;
        }

        /// <summary>
        /// Appends to the caller's list without clearing it and returns the list's total count. For
        /// example, a list holding 3 items that gains 2 children returns 5. If enumeration throws
        /// partway, the children added before the failure stay in the list.
        /// </summary>
        public int GetChildren(IEP_BaseDataObject parent, string childList, ref List<IEP_BaseDataObject> children)
        {
            if (parent == null)
            {
                return 0;
            }

            if (childList == "")
            {
                return 0;
            }

            try
            {
                IEnumBaseDataObject childrenEnum =  parent.GetChildren(childList);
                IEP_BaseDataObject child =  childrenEnum.GetSingleNext();
                while (child != null)
                {
                    children.Add(child);
                    child = childrenEnum.GetSingleNext();
                }
            }
            catch (Exception ex)
            {
                // Reading the parent id has its own empty catch, so a second failure cannot hide
                // the original exception. The message just leaves the id out.
                string parentId = "";
                try
                {
                    parentId = parent.GetId();
                }
                catch
                {
                }

                string msg;
                if (parentId != "")
                {
                    msg = "Exception '" + ex.Message + "' occured during fetch of GetChildren(\"" + childList + "\") on object \"" + parentId + "\".";
                }
                else
                {
                    msg = "Exception '" + ex.Message + "' occured during fetch of GetChildren(\"" + childList + "\").";
                }
                COLogger.Instance.CriticalError(msg);
            }

            return children.Count;
        }

        /// <summary>
        /// Creates a child of childType with class classType under parent. It returns null on a
        /// null parent, an empty type, or an exception (logged with the parent id when that can be
        /// read). Import uses it to create new change orders under the current project.
        /// </summary>
        public IEP_BaseDataObject NewObject(IEP_BaseDataObject parent, string childType, string classType)
        {
            if (parent == null)
            {
                return null;
            }

            if (classType == "" || childType == "")
            {
                return null;
            }

            IEP_BaseDataObject result = null;

            try
            {
                result = parent.NewChild(childType, classType);
            }
            catch (Exception ex)
            {
                string parentId = "";
                try
                {
                    parentId = parent.GetId();
                }
                catch
                {
                }

                string msg;
                if (parentId != "")
                {
                    msg = "Exception '" + ex.Message + "' occured during creation of NewChild(\"" + childType + "\", \"" + classType + "\") on parent '" + parentId + "'.";
                }
                else
                {
                    msg = "Exception '" + ex.Message + "' occured during creation of NewChild(\"" + childType + "\", \"" + classType + "\").";
                }
                COLogger.Instance.CriticalError(msg);
            }

            return result;
        }

        /// <summary>
        /// Returns whatever the parent's AddChild returns. Null means bad arguments or a logged
        /// exception.
        /// </summary>
        public IEP_BaseDataObject AddChild(IEP_BaseDataObject parent, IEP_BaseDataObject child, string childType)
        {
            if (parent == null || child == null)
            {
                return null;
            }

            if (childType == "")
            {
                return null;
            }

            IEP_BaseDataObject result = null;

            try
            {
                result = parent.AddChild(childType, child);
            }
            catch (Exception ex)
            {
                string parentId = "";
                string childId = "";
                // parentId is read first. If reading the child id then throws, childId stays empty
                // and the shorter message is used even though parentId is known.
                try
                {
                    parentId = parent.GetId();
                    childId = child.GetId();
                }
                catch
                {
                }

                string msg;
                if (parentId != "" && childId != "")
                {
                    msg = "Exception '" + ex.Message + "' occured during execution of AddChild(\"" + childType + "\", \"" + childId + "\") on parent '" + parentId + "'.";
                }
                else
                {
                    msg = "Exception '" + ex.Message + "' occured during execution of AddChild(\"" + childType + "\").";
                }
                COLogger.Instance.CriticalError(msg);
            }

            return result;
        }

        /// <summary>
        /// Returns false when the parent or child is null or the child type is empty.
        /// </summary>
        public bool RemoveChild(IEP_BaseDataObject parent, IEP_BaseDataObject child, string childType)
        {
            if (parent == null || child == null)
            {
                return false;
            }

            if (childType == "")
            {
                return false;
            }

            try
            {
                parent.RemoveChild(childType, child);
            }
            catch (Exception ex)
            {
                string parentId = "";
                string childId = "";
                try
                {
                    parentId = parent.GetId();
                    childId = child.GetId();
                }
                catch
                {
                }

                string msg;
                if (parentId != "" && childId != "")
                {
                    msg = "Exception '" + ex.Message + "' occured during execution of RemoveChild(\"" + childType + "\", \"" + childId + "\") on parent '" + parentId + "'.";
                }
                else
                {
                    msg = "Exception '" + ex.Message + "' occured during execution of RemoveChild(\"" + childType + "\").";
                }
                COLogger.Instance.CriticalError(msg);
            }

            return true;
        }

        /// <summary>
        /// Runs the server method invalidate_all_changeorders on the current calc model. It returns
        /// false when no calc model is set or the call throws. Import calls it before processing
        /// the cache and calls DeleteInvalidChangeOrders afterwards, both only when the
        /// CallServerMethods setting is on.
        /// </summary>
        public bool InvalidateAllChangeOrders()
        {
            bool success = false;

            if (m_currentCalcModel != null)
            {
                string msg = "Invalidating all change orders of calc model '" + m_currentCalcModelId + "'.";
                COLogger.Instance.Log(msg);

                try
                {
                    m_currentCalcModel.ExecuteServerMethod("invalidate_all_changeorders");

                    success = true;
                }
                catch (Exception ex)
                {
                    msg = "Exception '" + ex.Message + "' occured during execution of server method 'invalidate_all_changeorders' on calc model '" + m_currentCalcModelId + "'.";
                    COLogger.Instance.CriticalError(msg);
                }
            }

            return success;
        }

        /// <summary>
        /// Runs the server method changeorder_garbage_collection on the current calc model.
        /// Failures are reported the same way as in InvalidateAllChangeOrders.
        /// </summary>
        public bool DeleteInvalidChangeOrders()
        {
            bool success = false;

            if (m_currentCalcModel != null)
            {
                string msg = "Deleting all invalid change orders of calc model '" + m_currentCalcModelId + "'.";
                COLogger.Instance.Log(msg);

                try
                {
                    m_currentCalcModel.ExecuteServerMethod("changeorder_garbage_collection");

                    success = true;
                }
                catch (Exception ex)
                {
                    msg = "Exception '" + ex.Message + "' occured during execution of server method 'changeorder_garbage_collection' on calc model '" + m_currentCalcModelId + "'.";
                    COLogger.Instance.CriticalError(msg);
                }
            }

            return success;
        }

        /// <summary>
        /// When the Commit setting is off, nothing is committed and the method reports success.
        /// Otherwise the transaction is committed through the current project object. It returns
        /// false when no project is set or the commit throws.
        /// </summary>
        public bool Commit()
        {
            bool success = false;

            if (!COSettingsManager.Instance.Commit)
            {
                return true;
            }

            if (m_currentProject != null)
            {
                try
                {
                    m_currentProject.CommitTransaction();

                    success = true;
                }
                catch (Exception ex)
                {
                    string msg = "Exception '" + ex.Message + "' occured during commit.";
                    COLogger.Instance.CriticalError(msg);
                }
            }

            return success;
        }

        /// <summary>
        /// Expects Connect to have run and Parse to have filled the caches. It returns false only
        /// when the project or calc model can't be found, and true in every other case. Two passes
        /// run over the change-order cache: the first attaches database objects, attributes and
        /// part-instance links, and the second links parent and child change orders.
        /// ResolveChangeOrderStructure runs between them.
        /// </summary>
        public bool Import()
        {
            bool success = true;

            // Find project
            if (m_currentProject == null)
            {
                // A project already set by SetProjectId with check, or by an earlier run, is
                // reused without searching again.
                m_currentProject = FindProject(m_currentProjectId);
            }
            if (m_currentProject == null)
            {
                string msg = "Project '" + m_currentProjectId + "' not found.";
                COLogger.Instance.FatalError(msg);
                return false;
            }
            else
            {
                string msg = "Found project '" + m_currentProjectId + "'.";
                COLogger.Instance.Log(msg);
            }

            // Find calc model
            if (m_currentCalcModel == null)
            {
                // m_currentProject is set by now, so FindCalcModel limits its search to calc
                // models whose externalid is this project's id.
                m_currentCalcModel = FindCalcModel(m_currentCalcModelId);
            }
            if (m_currentCalcModel == null)
            {
                string msg;
                if (m_foundPRCEnvTable)
                {
                    msg = "Calc model '" + m_currentCalcModelId + "' not found in project '" + m_currentProjectId + "'.";
                }
                else
                {
                    msg = "No matching calc models '" + m_currentCalcModelId + "' found in project '" + m_currentProjectId + "'.";
                }
                COLogger.Instance.FatalError(msg);
                return false;
            }
            else
            {
                string msg = "Found calc model '" + m_currentCalcModelId + "'.";
                COLogger.Instance.Log(msg);
            }

            EPCalcModelProxy calcModel = new EPCalcModelProxy(m_currentCalcModel, true);

            // Invalidate all change orders
            if (COSettingsManager.Instance.CallServerMethods)
            {
                InvalidateAllChangeOrders();
            }

            // Iterate cached change orders
            EPChangeOrder co = null;
            while (EPChangeOrderCache.Instance.hasMoreChangeOrders())
            {
                co = EPChangeOrderCache.Instance.getNextChangeOrder();
                if (co != null)
                {
                    // Handle change order
                    string coId = co.ExternalId;
                    // An empty ExternalId means Parse never saw a UUID value for this change
                    // order. It is logged as critical and skipped.
                    if (coId != "")
                    {
                        // Change orders that already carry a database object from an earlier run
                        // keep it. Only the others are searched for or created.
                        if (co.getObject() == null)
                        {
                            IEP_BaseDataObject token = null;

                            // Search project for change
                            token = FindChangeOrder(coId);
                            if (token == null)
                            {
                                token = NewObject(m_currentProject, "mfgchangeorder", "mfgchangeorder");

                                // The UpdateState recorded here tells the change order whether its
                                // database object was just created or found.
                                co.UpdateState = EPChangeOrder.UpdateStateType.New;

                                string msg = "New change order '" + co.Name + "' (" + coId + ").";
                                COLogger.Instance.Log(msg);
                            }
                            else
                            {
                                co.UpdateState = EPChangeOrder.UpdateStateType.Existing;
                            }
                            co.setObject(token);
                        }

                        // Link to calc model
                        co.setCalcModel(calcModel);

                        // Handle attributes
                        co.loadAttributes();
                        co.store();

                        // Link to change
                        co.link(calcModel);

                        // Iterate add, cut and extend part instances
                        for (EPPartInstanceLink.OperationType op = EPPartInstanceLink.OperationType.Add; op <= EPPartInstanceLink.OperationType.Extend; op++)
                        {
                            co.loadPartInstances(op);
                        }
                        while (co.hasMorePartInstances())
                        {
                            EPPartInstanceLink pil = co.getNextPartInstance();
                            EPPartInstanceProxy pi = pil.getPartInstance();
                            EPPartInstanceLink.OperationType operation = pil.Operation;
                            string pid = pil.Id;
                            string plid = pil.LinkUuid;
                            // A link without a proxy is resolved by the part id from the XML UUID.
                            // A cached proxy is used first, otherwise a new one is created. The
                            // database is searched only while the proxy has no object, and a hit
                            // sets the proxy's name and number to the part id. The proxy is stored
                            // on the link even without a database object.
                            if (pi == null)
                            {
                                pi = EPPartInstanceProxyCache.Instance.getPartInstance(pid);
                                if (pi == null)
                                {
                                    pi = EPPartInstanceProxyCache.Instance.newPartInstance(pid);
                                }
                                if (pi.getObject() == null)
                                {
                                    IEP_BaseDataObject token = null;

                                    // Search project for part instance
                                    token = FindPartInstance(pid, plid);
                                    if (token != null)
                                    {
                                        pi.setObject(token);
                                        pi.Name = pid;
                                        pi.Number = pid;
                                    }
                                }

                                pil.setPartInstance(pi);
                            }
                            // A link is only made when the proxy has a database object. Part
                            // instances without one are logged as a plain message rather than an
                            // error.
                            if (pi != null && pi.getObject() != null)
                            {
                                // Links whose state is Existing (loaded from the database) are skipped, which avoids
                                // re-linking relations that already exist.
                                if (pil.UpdateState != EPPartInstanceLink.UpdateStateType.Existing)
                                {
                                    co.link(pi, operation);
                                }
                            }
                            else
                            {
                                string msg = "Part instance '" + pid + "' for '" + EPPartInstanceLink.getOperation(operation) + "' relation to change order '" + coId + "' not found.";
                                COLogger.Instance.Log(msg);
                            }
                        }
                        // The part-instance position is reset before removePartInstances runs for
                        // the same three operations.
                        co.resetPartInstances();

                        // Iterate remove part instances
                        for (EPPartInstanceLink.OperationType op = EPPartInstanceLink.OperationType.Add; op <= EPPartInstanceLink.OperationType.Extend; op++)
                        {
                            co.removePartInstances(op);
                        }
                    }
                    else
                    {
                        string msg = "Invalid change order '" + co.Name + "', empty id.";
                        COLogger.Instance.CriticalError(msg);
                    }
                }
            }
            EPChangeOrderCache.Instance.resetChangeOrders();

            // Resolve change order structure
            ResolveChangeOrderStructure();

            // Iterate all cached change orders
            while (EPChangeOrderCache.Instance.hasMoreChangeOrders())
            {
                co = EPChangeOrderCache.Instance.getNextChangeOrder();
                if (co != null)
                {
                    // For all child change orders
                    co.loadChildChangeOrders();

                    if (co.getObject() == null)
                    {
                        string msg = "No database object for change order '" + co.Name + "' (" + co.ExternalId + ").";
                        COLogger.Instance.Log(msg);
                    }

                    while (co.hasMoreChildChangeOrders())
                    {
                        EPChangeOrderLink col = co.getNextChildChangeOrder();
                        EPChangeOrder cox = col.getChangeOrder();
                        // This pass looks up unresolved children in the cache by the link's Id,
                        // whereas ResolveChangeOrderStructure uses the link's Uuid.
                        string cid = col.Id;
                        if (cox == null)
                        {
                            // Search cache
                            cox = EPChangeOrderCache.Instance.findChangeOrder(cid);
                            if (cox != null)
                            {
                                col.setChangeOrder(cox);
                            }
                        }
                        if (cox != null)
                        {
                            // Link parent and child
                            co.link(cox);

                            // Child inherits status from parent
                            if (cox.Status == EPChangeOrder.StatusType.Unknown)
                            {
                                cox.Status = co.Status;
                            }

                            // Link child to calc model
                            cox.link(calcModel);
                        }
                    }
                    co.resetChildChangeOrders();

                    // Remove un-serialized links
                    co.removeChildChangeOrders();
                }
            }
            // Rewinds the cache once more so that later passes start from the beginning.
            EPChangeOrderCache.Instance.resetChangeOrders();

            // Delete invalid change orders
            if (COSettingsManager.Instance.CallServerMethods)
            {
                DeleteInvalidChangeOrders();
            }

            // Commit
            Commit();

            return success;
        }

        /// <summary>
        /// Reads the file as a stream of elements and keeps "current" context in locals: the
        /// change-order instance, the part instance, the root product specification, the operation
        /// and the status. Later elements are interpreted against that context, so element order in
        /// the file matters. It returns false only when the file is missing. The calc model id is
        /// rebuilt at the end.
        /// </summary>
        public bool Parse(string xmlFile, bool analyze)
        {
            // Clearing the calc model object makes the next Import look it up again by the id
            // built at the end of this method.
            m_currentCalcModel = null;

            if (!File.Exists(xmlFile))
            {
                return false;
            }

            // Reset on each parse because FindCalcModel and Import choose their message wording
            // from it.
            m_foundPRCEnvTable = false;

            EPChangeOrder currentChangeOrder = null;
            EPChangeOrder.StatusType currentStatus = EPChangeOrder.StatusType.Unknown;
            EPPartInstanceLink.OperationType currentOperation = EPPartInstanceLink.OperationType.Unknown;
            EPPartInstanceLink currentLink = null;

            string currentChangeInstance = "";
            string currentRootPRC = "";
            string currentRootPRCOTD = "";
            string currentEnvTable = "";
            string currentChangePartInstance = "";

            // Set XML file name and open document
            m_xmlFile = xmlFile;
            COXMLReader.COXMLReader xml = COXMLReader.COXMLReader.Create(m_xmlFile);
            xml.AnalyzeMode = analyze;

            // Read document
            while (xml.Read())
            {
                #region XML traversal members

                // A self-closing element gets no separate end node, so EndElement is called right
                // after handling it. This keeps each StartElement call paired with an EndElement
                // call.
                bool bEmptyElement = false;

                // Test for single tag
                if (xml.IsEmptyElement)
                {
                    bEmptyElement = true;
                }

                // Handle nested elements
                if (xml.IsStartElement())
                {
                    xml.StartElement();

                    COXMLReader.COXMLReader.ElementType nodeType = xml.GetElement();
                    switch (nodeType)
                    {
                        case COXMLReader.COXMLReader.ElementType.Package:
                            {
                                xml.ReadPackage();
                            }
                            break;

                        case COXMLReader.COXMLReader.ElementType.Instance:
                            {
                                // Read
                                xml.ReadInstance();

                                // Handle nested elements
                                COXMLReader.COXMLReader.InstanceType nodeInstance = xml.GetInstance();
                                switch (nodeInstance)
                                {
                                    case COXMLReader.COXMLReader.InstanceType.ChangeOrder:
                                        {
                                            string id = xml.GetId();
                                            if (id != currentChangeInstance)
                                            {
                                                currentChangeInstance = id;
                                            }
                                        }
                                        break;

                                    case COXMLReader.COXMLReader.InstanceType.PartInstance:
                                        {
                                            currentChangePartInstance = xml.GetId();
                                        }
                                        break;

                                    case COXMLReader.COXMLReader.InstanceType.ProductSpecification:
                                        {
                                            string id = xml.GetId();
                                            // The first product specification becomes the root.
                                            // Later ones are warned about and their ids ignored.
                                            if (currentRootPRC == "")
                                            {
                                                currentRootPRC = id;
                                            }
                                            else
                                            {
                                                string msg = "Multiple product specifications found. Using '" + currentRootPRC + "', ignoring '" + id + "'.";
                                                COLogger.Instance.Warning(msg);
                                            }
                                        }
                                        break;

                                    default:
                                        {
                                            string msg = "Unknown XML instance type.";
                                            COLogger.Instance.Warning(msg);
                                        }
                                        break;
                                }
                            }
                            break;

                        case COXMLReader.COXMLReader.ElementType.Attribute:
                            {
                                // Read attribute
                                xml.ReadAttribute();

                                // Cache attribute
                                string attribute = xml.GetAttribute();
                                // Inside change-order or part-instance context, the attribute name
                                // chooses the operation for later part-instance UUIDs. "ExtII" and
                                // "ExtendII" both mean Extend, and "ChangeOrder" resets the
                                // operation to Unknown, which stops links from being created.
                                // Other names leave the operation unchanged.
                                if (xml.GetInstance() == COXMLReader.COXMLReader.InstanceType.ChangeOrder || xml.GetInstance() == COXMLReader.COXMLReader.InstanceType.PartInstance)
                                {
                                    if (attribute == "AddII")
                                    {
                                        currentOperation = EPPartInstanceLink.OperationType.Add;
                                    }
                                    else if (attribute == "CutII")
                                    {
                                        currentOperation = EPPartInstanceLink.OperationType.Cut;
                                    }
                                    else if (attribute == "ExtII" || attribute == "ExtendII")
                                    {
                                        currentOperation = EPPartInstanceLink.OperationType.Extend;
                                    }
                                    else if (attribute == "ChangeOrder")
                                    {
                                        currentOperation = EPPartInstanceLink.OperationType.Unknown;
                                    }
                                }
                                else if (xml.GetInstance() == COXMLReader.COXMLReader.InstanceType.ProductSpecification)
                                {
                                    // Inside product-specification context, the attribute name is
                                    // the status given to the Target change orders that follow.
                                    // Any name not listed becomes Unknown.
                                    if (attribute == "Available")
                                    {
                                        currentStatus = EPChangeOrder.StatusType.Available;
                                    }
                                    else if (attribute == "In Work")
                                    {
                                        currentStatus = EPChangeOrder.StatusType.InWork;
                                    }
                                    else if (attribute == "Incorporated")
                                    {
                                        currentStatus = EPChangeOrder.StatusType.Incorporated;
                                    }
                                    else if (attribute == "Non-Incorporated")
                                    {
                                        currentStatus = EPChangeOrder.StatusType.NonIncorporated;
                                    }
                                    else if (attribute == "Obsolete")
                                    {
                                        currentStatus = EPChangeOrder.StatusType.Obsolete;
                                    }
                                    else if (attribute == "Removed")
                                    {
                                        currentStatus = EPChangeOrder.StatusType.Removed;
                                    }
                                    else
                                    {
                                        currentStatus = EPChangeOrder.StatusType.Unknown;
                                    }
                                }
                            }
                            break;

                        case COXMLReader.COXMLReader.ElementType.Value:
                            {
                                // Read value
                                xml.ReadValue();

                                // Handle nested elements
                                COXMLReader.COXMLReader.InstanceType nodeInstance = xml.GetInstance();

                                // Cache value
                                string attribute = xml.GetAttribute();
                                string value = xml.GetValue();
                                switch (nodeInstance)
                                {
                                    case COXMLReader.COXMLReader.InstanceType.ChangeOrder:
                                        {
                                            // currentChangeOrder changes only when a UUID value
                                            // arrives. Within an instance, UUID must therefore
                                            // come before V_name and V_description, or those
                                            // values go to the previous change order.
                                            if (attribute == "UUID")
                                            {
                                                currentChangeOrder = EPChangeOrderCache.Instance.getChangeOrder(currentChangeInstance);
                                                if (currentChangeOrder != null)
                                                {
                                                    // The change order's ExternalId is the UUID value
                                                    // from the XML. Import later matches it against
                                                    // externalid in the database.
                                                    currentChangeOrder.ExternalId = value;
                                                    // Add Unloaded change orders to cache
                                                    EPChangeOrderCache.Instance.addUnloadedChangeOrderId(currentChangeOrder.ExternalId);
                                                }
                                            }
                                            if (currentChangeOrder == null || attribute == "OTD")      
                                            {
                                                // Ignore
                                            }
                                            else if (attribute == "V_name")
                                            {
                                                // The name is used both as the full name and as the
                                                // short name.
                                                currentChangeOrder.Name = value;
                                                currentChangeOrder.NameShort = value;
                                            }
                                            else if (attribute == "V_description")
                                            {
                                                currentChangeOrder.Description = value;
                                            }
                                        }
                                        break;

                                    case COXMLReader.COXMLReader.InstanceType.PartInstance:
                                        {
                                            // Part-instance values are ignored until a
                                            // PartInstance instance element has supplied an id.
                                            if (currentChangePartInstance == "")
                                            {
                                                break;
                                            }
                                            if (attribute == "UUID")
                                            {
                                                string pid = value;
                                                // Every UUID is registered as unloaded, even when no
                                                // link is created below.
                                                EPPartInstanceProxyCache.Instance.addUnloadedPartInstanceId(pid);
                                                if (currentChangeOrder != null && pid != "")
                                                {
                                                    // Clearing currentLink first means a LinkUUID that
                                                    // follows a UUID without a new link is dropped
                                                    // rather than written onto an earlier link.
                                                    currentLink = null;
                                                    if (currentOperation != EPPartInstanceLink.OperationType.Unknown)
                                                    {
                                                        currentLink = currentChangeOrder.addPartInstance(pid, currentOperation);
                                                        // The link's Uuid is the XML instance id. The part
                                                        // id itself comes from the UUID value.
                                                        currentLink.Uuid = currentChangePartInstance;
                                                    }
                                                }
                                            }
                                            else if (attribute == "LinkUUID")
                                            {
                                                string plid = value;
                                                if (currentLink != null && plid != "")
                                                {
                                                    // Fills LinkUuid on the most recently created link.
                                                    // Import passes it to FindPartInstance as the second
                                                    // key.
                                                    currentLink.LinkUuid = plid;
                                                }
                                            }
                                        }
                                        break;

                                    case COXMLReader.COXMLReader.InstanceType.ProductSpecification:
                                        {
                                            // PRCOTD and PRCEnvTable are only taken after a root
                                            // product specification id is known. Both feed into
                                            // the calc model id built at the end.
                                            if (currentRootPRC == "")
                                            {
                                                break;
                                            }
                                            if (attribute == "PRCOTD")
                                            {
                                                currentRootPRCOTD = value;
                                            }
                                            else if (attribute == "PRCEnvTable")
                                            {
                                                currentEnvTable = value;
                                                m_foundPRCEnvTable = true;
                                            }
                                        }
                                        break;

                                    default:
                                        {
                                            string msg = "Unknown XML instance type.";
                                            COLogger.Instance.Warning(msg);
                                        }
                                        break;
                                }
                            }
                            break;

                        case COXMLReader.COXMLReader.ElementType.Target:
                            {
                                // Read target
                                xml.ReadTarget();

                                // Cache target
                                string target = xml.GetTarget();
                                if (xml.GetInstance() == COXMLReader.COXMLReader.InstanceType.ProductSpecification)
                                {
                                    // Here the target names a change-order instance, which
                                    // receives the status from the most recent status attribute.
                                    if (target != "")
                                    {
                                        EPChangeOrder co = EPChangeOrderCache.Instance.getChangeOrder(target);
                                        if (co != null)
                                        {
                                            co.Status = currentStatus;
                                            // Check CO participation in calc model's change orders
                                            co.isLinkedToCalcModel();
                                        }
                                    }
                                }
                                else if (xml.GetInstance() == COXMLReader.COXMLReader.InstanceType.ChangeOrder)
                                {
                                    // A target inside a change order is recorded as a child
                                    // reference by id only. ResolveChangeOrderStructure and Import
                                    // resolve it later against the cache.
                                    if (currentChangeOrder != null && target != "")
                                    {
                                        currentChangeOrder.addChildChangeOrder(target);
                                    }
                                }
                            }
                            break;

                        default:
                            {
                                string msg = "Unknown XML element type.";
                                COLogger.Instance.Warning(msg);
                            }
                            break;
                    }

                    // Process empty element end
                    if (bEmptyElement)
                    {
                        xml.EndElement();
                    }
                }
                else
                {
                    // Every node that is not a start element is handed to EndElement.
                    xml.EndElement();
                }

                #endregion
            }

            // Build calc model id
            m_currentCalcModelId = currentRootPRC;
            if (m_foundPRCEnvTable)
            {
                m_currentCalcModelId += "_" + currentEnvTable + @".";
            }
            else
            {
                m_currentCalcModelId += @"_*.";
            }
            m_currentCalcModelId += currentRootPRCOTD;
            // Only the OTD part is kept as the product specification id, which Dump uses as the
            // proxy's PRC and description.
            m_currentPRCId = currentRootPRCOTD;

            return true;
        }

        /// <summary>
        /// m_currentProjectId is set only by SetProjectId. m_currentCalcModelId is set by
        /// SetCalcModelId, Parse and FindCalcModel. m_currentPRCId is set by Parse.
        /// </summary>
        private string m_currentProjectId = "";
        private string m_currentCalcModelId = "";
        private string m_currentPRCId = "";

        public bool UnitTests()
        {
            return false;
        }

        /// <summary>
        /// Returns false only when the XML file path is the empty string. Otherwise it logs the
        /// project and file, and builds a calc model proxy from the parsed id rather than from a
        /// database object. It then dumps both caches.
        /// </summary>
        public bool Dump()
        {
            if (m_xmlFile == "")
            {
                return false;
            }

            string msg = "";

            if (m_currentProjectId != "")
            {
                msg = "---- Project and File ----";
                COLogger.Instance.Log(msg);
                msg = "    project=" + m_currentProjectId;
                COLogger.Instance.Log(msg);
                msg = "    xmlfile=" + m_xmlFile;
                COLogger.Instance.Log(msg);
            }

            if (m_currentCalcModelId != "")
            {
                EPCalcModelProxy calcModel = new EPCalcModelProxy(m_currentCalcModelId);
                if (calcModel != null)
                {
                    calcModel.Name = m_currentCalcModelId;
                    calcModel.PRC = m_currentPRCId;
                    calcModel.Description = m_currentPRCId;
                    calcModel.dump(true);
                }
            }

            EPChangeOrderCache.Instance.dump();
            EPPartInstanceProxyCache.Instance.dump(false);

            return true;
        }

        /// <summary>
        /// For each cached change order, looks up each child link that has no change order yet in
        /// the cache by the link's Uuid. A found child gets the parent's status if its own is
        /// Unknown, and is attached to the link. A missing child is only logged. Both the child and
        /// cache positions are reset, so Import's second pass can walk them again.
        /// </summary>
        public void ResolveChangeOrderStructure()
        {
            while (EPChangeOrderCache.Instance.hasMoreChangeOrders())
            {
                EPChangeOrder co = EPChangeOrderCache.Instance.getNextChangeOrder();
                if (co != null)
                {
                    string coId = co.ExternalId;
                    while (co.hasMoreChildChangeOrders())
                    {
                        EPChangeOrderLink col = co.getNextChildChangeOrder();
                        EPChangeOrder cox = col.getChangeOrder();
                        string cid = col.Uuid;
                        if (cox == null)
                        {
                            // Search cache
                            cox = EPChangeOrderCache.Instance.findChangeOrder(cid);
                            if (cox != null)
                            {
                                // Child inherits status from parent
                                if (cox.Status == EPChangeOrder.StatusType.Unknown)
                                {
                                    cox.Status = co.Status;
                                }
                                col.setChangeOrder(cox);
                            }
                            else
                            {
                                string msg = "Change order '" + cid + "' not found (child of change order '" + co.Name + "' (" + coId + "').";
                                COLogger.Instance.Log(msg);
                            }
                        }
                    }
                    co.resetChildChangeOrders();
                }
            }
            EPChangeOrderCache.Instance.resetChangeOrders();
        }

        public bool ReadAllChangeOrders(string xmlFile)
        {
            if (!File.Exists(xmlFile))
            {
                return false;
            }

            return true;
        }

        public bool Clean()
        {
            return true;
        }

        /// <summary>
        /// The caches are singletons that Parse fills without clearing, so this clears the
        /// change-order cache and the unloaded part-instance ids.
        /// </summary>
        public void ResetCOInfo()
        {
            EPChangeOrderCache.Instance.ResetCOCache();
            EPPartInstanceProxyCache.Instance.resetUnloadedPartInstanceIds();
        }

        public enum SearchOperator
        {
            SO_Equal = 1,
            SO_NotEqual = 2,
            SO_LessThan = 3,
            SO_LessThanOrEqual = 4,
            SO_GreaterThan = 5,
            SO_GreaterThanOrEqual = 6,
            SO_CaseSensitive = 8
        }

        /// <summary>
        /// Each criterion's value says how it joins the next one: all but the last use SC_And, and
        /// the last uses SC_NoCatenation. ResetSearch also receives SC_NoCatenation.
        /// </summary>
        public enum SearchConcatenation
        {
            SC_NoCatenation = 0,
            SC_And = 1,
            SC_Or = 2
        }

        private class COImportManagerInstance
        {
            /// <summary>
            /// An explicit static constructor stops the holder type from being marked
            /// beforefieldinit, so the instance is created when Instance is first read.
            /// </summary>
            static COImportManagerInstance()
            {
            }

            internal static readonly COImportManager m_instance = new COImportManager();
        }

        /// <summary>
        /// Key pair under which Connect reads the batch-transaction session value.
        /// </summary>
        private const string KeyBase = "COLoader";
        private const string KeyBatchTransaction = "batchtransaction";
        /// <summary>
        /// Used both as the table searched in FindProject and as the attribute that limits the
        /// FindObject(array) and FindPartInstance searches to the current project.
        /// </summary>
        private const string ProjectClassName = "ergoproject";

        /// <summary>
        /// Replaced by every Connect call and set to null by Terminate.
        /// </summary>
        private IEPIPDClient m_ipdClient = null;
        private IEP_SessionDataMng m_ipdSDM = null;
        private string m_xmlFile = null;

        private bool m_connected = false;
        /// <summary>
        /// Stays 0 until Connect obtains an id. Only a positive id counts as connected.
        /// </summary>
        private int m_clientId = 0;
        private IEP_BaseDataObject m_archiveRoot = null;
        private IEP_BaseDataObject m_projectRoot = null;
        /// <summary>
        /// One query object shared by all searches. Each search resets it first, so a search must
        /// finish reading its results before another search starts.
        /// </summary>
        private IEP_Query m_query = null;
        private IEP_BaseDataObject m_currentProject = null;
        private IEP_BaseDataObject m_currentCalcModel = null;

        /// <summary>
        /// Set by Parse when a PRCEnvTable value was read. It chooses between exact and "matching"
        /// wording in the calc-model messages.
        /// </summary>
        private bool m_foundPRCEnvTable = false;
    }
}
