// Stand-in for the EPCONFIGFACTORYCACHELib COM type library of the PLM database server: the object-cache view of
// the business data objects used by the IPD connector (023). The same database objects (DOProjectRootClass) and
// enumerators serve these interfaces.
using System;

namespace EPCONFIGFACTORYCACHELib
{
    public enum EPDeleteOptions { EPDeleteNone = 0, EPDeleteConsiderParent = 1, EPDeleteCascade = 2, EPDeleteRelationships = 4 }

    public interface IEnumBaseDataObject
    {
        IEP_BaseDataObject GetSingleNext();
    }

    public interface IEP_BaseDataObject
    {
        string GetId();
        string GetTableName();
        string GetTypeName();
        object GetAttribute(string name);
        void SetAttribute(string name, object value);
        Array GetAttributes(ref Array names);
        Array SetAttributes(ref Array values);
        void CommitTransaction();
        void RollbackTransaction();
        void Delete(EPDeleteOptions options);
        IEnumBaseDataObject GetChildren(string list);
        IEP_BaseDataObject NewChild(string list, string type);
        IEP_BaseDataObject AddChild(string list, IEP_BaseDataObject child);
        IEnumBaseDataObject FindUsage();
        int IsDerivedFromClass2(string className);
        IEP_BaseDataObject Copy(int options, IEP_BaseDataObject newParent);
    }
}

namespace EPCONFIGFACTORYCACHELib
{
    public interface IAttributeDictionary { }

    public interface IEPAttribute { object GetProperty(int id); }
    public interface IEPGroup { object GetProperty(int id); }
    public interface IEPPage { object GetProperty(int id); }
    public interface IEPPCInfo { object GetProperty(int id); }

    public interface IEPParentChild
    {
        object GetProperty(int id);
        IEPPCInfo GetPCInfo(string browserId);
        IEPPCInfoEnum GetPCInfoEnum();
    }

    public interface IEPType
    {
        object GetProperty(int id);
        IEPAttributeEnum GetAttributeEnum();
        IEPGroupEnum GetGroupEnum();
        IEPPageEnum GetPageEnum();
    }

    public interface IEPAttributeEnum { IEPAttribute GetSingleNext(); }
    public interface IEPGroupEnum { IEPGroup GetSingleNext(); }
    public interface IEPPageEnum { IEPPage GetSingleNext(); }
    public interface IEPPCInfoEnum { IEPPCInfo GetSingleNext(); }
    public interface IEPParentChildEnum { IEPParentChild GetSingleNext(); }
    public interface IEPTypeEnum { IEPType GetSingleNext(); }

    public interface IEP_ConfigurationFactory
    {
        IEPTypeEnum GetPlanTypeEnum(string config);
    }

    public interface IEPConfigFactory
    {
        IEPType GetType(string type, string config);
        IEPParentChildEnum GetParentChildEnum(string type, string config);
    }

    public interface IEPConfigFactoryCache
    {
        IEPParentChildEnum GetPCEnum(IEP_BaseDataObject bdo, string type, object reserved, string browserId, int flags);
        IEPParentChildEnum GetPPRRelationsEnumByDO(IEP_BaseDataObject bdo, string config);
        IEPParentChildEnum GetPPRRelationsEnum(string type, string config);
        IEP_ConfigurationFactory GetRealConfigFactory();
    }
}
