// Stand-in for the CSObjectCacheLib COM type library (the client-side object cache of the PLM database server).
// This server hands out its own objects directly, so a cached object's server object is itself
// (ERGOPLANDOIMPLLib.DOProjectRootClass.GetServerObject).
namespace CSObjectCacheLib
{
    public interface ICSBaseDataObject
    {
        ERGOPLANDOIMPLLib.DOProjectRoot GetServerObject();
    }
}
