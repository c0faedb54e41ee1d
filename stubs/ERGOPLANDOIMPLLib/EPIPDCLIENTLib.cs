// Stand-in for the EPIPDCLIENTLib COM type library of the PLM database server: the client (login, client ids,
// server objects by ProgId, session data manager) and its enums. The working client is EPIPDClientClass here,
// the store is ERGOPLANDOIMPLLib.Database.
using System;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic.CompilerServices;
using ERGOPLANDOIMPLLib;

namespace EPIPDCLIENTLib
{
    /// <summary>
    /// The code writes EPIPDCLIENTLib.IEnumBaseDataObject qualified and ERGOPLANDOIMPLLib.IEnumBaseDataObject
    /// too, and plain IEnumBaseDataObject in files importing both namespaces. A standard module's nested type is
    /// reached as EPIPDCLIENTLib.IEnumBaseDataObject in Visual Basic, yet loses to the namespace's own type in
    /// an unqualified lookup, so the simple name stays unambiguous (C# sees only ERGOPLANDOIMPLLib's).
    /// </summary>
    [StandardModule]
    public static class EnumTypes
    {
        public interface IEnumBaseDataObject : ERGOPLANDOIMPLLib.IEnumBaseDataObject { }
    }

    public enum EPLockMode
    {
        // a lock that only reads: several clients may hold it together
        EPLockModeRead = 1, EPReadOnlyLock = 1, SS_READONLY = 1, EPLOCK_SHARED = 1, EPConsult = 1, normal = 1,
        // a lock for writing: one client alone
        EPLockModeWrite = 2, EPReadWriteLock = 2, EPLock = 2, EPLOCK_EXCLUSIVE = 2, EP_LM_EXCLUSIVE = 2,
        EP_RM_EXCLUSIVE = 2, ceWriteLock = 2, ceUpdateLock = 2, EP_PT_UPDATE = 2, e2PHASE_LOCK = 2,
        epLockModeAlways = 2, EP_LOCK_TEMP = 2, EPLOCK_EXCLUSIVE_RECURSIVE = 2
    }

    public enum SESSIONDATATYPE
    {
        // value types of the session data table (string values are the only kind stored)
        SESSIONDATATYPE_Value = 0, SESSION_VALUE = 0, epAsString = 0, ESIC_DATATYPE_STRING = 0, ceSTRING = 0,
        SESSIONDATATYPE_S = 0, vbPrimary = 0, Data = 0, SDT_ExistingValue = 0,
        SESSIONDATATYPE_User = 1, vbSecondary = 1, CFG_SECTION = 1, SESSIONTYPE_REPLACE = 1,
        SDT_bool = 2
    }

    public enum Operator { epEQUAL = 1, epNOTEQUAL = 2, epLESS = 3, epLESSEQUAL = 4, epGREATER = 5, epGREATEREQUAL = 6 }

    public interface IEP_SessionDataMng
    {
        object GetDataVB(string key, string valueName, SESSIONDATATYPE type);
        void GetData(string key, string valueName, ushort type, out object value, SESSIONDATATYPE mode);
        object GetObjectDataVB(IEP_BaseDataObject obj, string key, string valueName, SESSIONDATATYPE type);
        void WriteObjectData(IEP_BaseDataObject obj, string key, string valueName, object value, SESSIONDATATYPE type);
        void DeleteObjectKey(IEP_BaseDataObject obj, string key, SESSIONDATATYPE type);
    }

    public interface IEPAttributeType
    {
        object Get(string property);
    }

    public interface IEPAttributeTypeEnum
    {
        IEPAttributeType GetSingleNext();
    }

    public interface IEPAttribute
    {
        IEPAttributeTypeEnum GetAttributeTypeEnum();
        object GetProperty(int id);
    }

    public interface IEPType
    {
        IEPAttribute GetAttribute(string name);
    }

    public interface IEPIPDClient
    {
        void SetLoginInfo(string user, string password);
        void GetUserInfo(out string user, out string password);
        int IsClientModuleAuthenticationEnabled();
        void SetClientModuleAuthenticationId(string signature);
        void SetCommunicationMode(int mode);
        void SetLanguageID(int languageId);
        int GetNewClientId();
        int GetNewClientIdEx(string module);
        object GetServerCOMObjectSlowByProgId(int clientId, string progId);
        IEP_SessionDataMng GetSessionDataMng();
        EPConfigFactory GetConfigFactoryCache();
        void SetCSOCInvalid(int clientId);
        void CommitAllTransactions();
        void UnregisterClientId(int clientId);
        void Disconnect();
    }

    /// <summary>Coclass interface of the client.</summary>
    [CoClass(typeof(EPIPDClientClass))]
    public interface EPIPDClient : IEPIPDClient { }
}
