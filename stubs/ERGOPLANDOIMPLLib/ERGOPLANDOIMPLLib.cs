// Stand-in for the ERGOPLANDOIMPLLib COM type library of the PLM database server (the business data objects,
// the generic query, graphic data, locks and rights), shaped as its interop assembly: interfaces for the COM
// interfaces and coclasses, enums and structs. The working classes behind them are in Database.cs,
// DOProjectRootClass.cs and EPGenericQueryClass.cs.
using System;

namespace ERGOPLANDOIMPLLib
{
    /// <summary>Attribute kinds; 001 passes them as the comparison argument of SetSearchAttribute, so both
    /// are equality codes there (1 "=", 9 "= case-sensitive", exact for object references).</summary>
    public enum EP_ATTRIBUTE_TYPE { AT_String = 1, AT_DataBase = 9 }

    /// <summary>Delete options: bit 2 also deletes the children no other object uses, bit 4 also deletes the
    /// relation objects that point at the object; everything else deletes the object alone.</summary>
    public enum EPDeleteOptions
    {
        ceDBDeleteNone = 0, EPDeleteObject = 0, EP_DELETE_OPTION_DELETE_BDO = 0, EPDelete_DO = 0, EP_YES = 0,
        DeleteOptionSci = 0, EPDelete_SCI = 0, EP_EXTERNAL_ONLY = 0, epUseRetentionTime = 0,
        EPConsiderParent = 1,
        EP_DP_CASCADE = 2, DeleteOptionNestedDO = 2, EPDELETEOPTION_DELETE_DELETE_DELETE = 2,
        ceDBDeleteRelationships = 4
    }

    public enum EPSortOrder { EP_DESCENDING = 0, EP_ASCENDING = 1 }

    public enum tagConstGraphicInfoLevel { EPGraphicLevelBasic = 0, EPGraphicLevelExtended = 1 }

    /// <summary>GetAllGraphicAttributesVB returns the number of graphic sets; one set is the OK case.</summary>
    public enum tagEPGraphicRetCodes { EPGraphicRetCodeNoData = 0, EPGraphicRetCodeOK = 1 }

    public struct tagEPGraphicInformation
    {
        public double[] dblMatrix;
    }

    /// <summary>Lock state returned by a lock request: lLockMode 0 = granted, otherwise the holder's lock.</summary>
    public struct EPLockInfo
    {
        public int lLockMode;
        public int lClientId;
        public string bstrObjectId;
        public string bstrUserName;
        public string bstrComputerName;
        public string bstrLockDate;
    }

    public interface IEnumBaseDataObject
    {
        DOProjectRoot GetSingleNext();
    }

    public interface IEPEnumBaseDataObject : EPIPDCLIENTLib.EnumTypes.IEnumBaseDataObject
    {
        int GetCount();
    }

    public interface IEP_BaseDataObject
    {
        string GetId();
        string GetTableName();
        object GetAttribute(string name);
        void SetAttribute(string name, object value);
        Array GetAttributes(ref Array names);
        Array SetAttributes(ref Array values);
        int GetListCount(string list);
        IEPEnumBaseDataObject GetChildren(string list);
        IEPEnumBaseDataObject GetAllChildren(string list);
        IEPEnumBaseDataObject GetChildrenSorted(string list, string attribute, int order);
        DOProjectRoot GetChild(string list, string id);
        DOProjectRoot NewChild(string list, string type);
        DOProjectRoot AddChild(string list, IEP_BaseDataObject child);
        void RemoveChild(string list, IEP_BaseDataObject child);
        void RemoveChildren(string list, IEnumBaseDataObject children);
        DOProjectRoot Copy(int options, IEP_BaseDataObject newParent);
        void Delete(EPDeleteOptions options = EPDeleteOptions.ceDBDeleteNone);
        IEPEnumBaseDataObject FindUsage();
        void ExecuteServerMethod(string name);
        void CommitTransaction();
        void RollbackTransaction();
    }

    /// <summary>Coclass interface of every business data object.</summary>
    public interface DOProjectRoot : IEP_BaseDataObject { }

    /// <summary>Coclass interface of workplace objects (same object, other class name).</summary>
    public interface DOWorkplace : DOProjectRoot { }

    public interface IEPLockObject
    {
        EPLockInfo LockObjectEx(EPIPDCLIENTLib.EPLockMode mode);
        void UnlockObject(EPIPDCLIENTLib.EPLockMode mode, int unlockNow);
        EPLockInfo IsObjectLocked { get; }
    }

    public interface IEPObjectRights
    {
        uint GetAllRights();
        IEPEnumBaseDataObject GetRightSubjects();
    }

    public interface IEPGraphicData
    {
        void GetAllGraphicAttributesVB(tagConstGraphicInfoLevel level, ref int count, ref tagEPGraphicInformation info);
        void SetAllGraphicAttributes(int level, ref int count, ref tagEPGraphicInformation info);
    }

    public interface IEPRelation
    {
        DOProjectRoot CreateRelationshipWithOwner(string list, IEP_BaseDataObject source, IEP_BaseDataObject target);
    }

    public interface IEP_Query
    {
        void ResetSearch(int catenation = 0);
        void SetSearchTable(string table);
        void SetSearchAttribute(string attribute, long op, object value, int catenation = 1);
        void SetSearchCatenation(int catenation);
        void SetSubQuery(string attribute, int op, EPGenericQuery query, int catenation = 1);
        void GetSubQuery(out EPGenericQuery query);
        void SetOrderAttribute(string attribute, int order = 1);
        IEPEnumBaseDataObject GetSearchResult();
        object GetObjectById(object id);
        object GetObjectByUUID(string uuid, string table);
    }

    /// <summary>Coclass interface of the generic query (ProgId ErgoplanDOImpl.EPGenericQuery).</summary>
    public interface EPGenericQuery : IEP_Query { }

    public interface IEP_SessionDataIOEx
    {
        void WriteData(string key, string valueName, string value);
        /// <summary>The value stored under key and value name; an empty value name gives all values of the key, comma separated.</summary>
        string ReadData(string key, string valueName);
    }
}

namespace ERGOPLANDOIMPLLib
{
    /// <summary>Coclass interface of the configuration factory (types and attribute definitions of the schema).</summary>
    public interface EPConfigFactory
    {
        EPIPDCLIENTLib.IEPType GetType(string type, string config);
    }
}
