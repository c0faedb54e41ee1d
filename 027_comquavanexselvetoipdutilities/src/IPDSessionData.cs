/*
 * Holds one connector and one type cache, both set once in the constructor and returned unchanged
 * by the two getters.
 */
using com.quavanex.selveto.ipdif;

namespace com.quavanex.selveto.ipdutilities
{
    public class IPDSessionData
    {
        public IPDSessionData(IPDConnector connector, IPDTypeCache typecache)
        {
            _connector = connector;
            _typecache = typecache;
        }
        public virtual IPDConnector getIPDConnector() { return _connector; }
        public virtual IPDTypeCache getTypeCache() { return _typecache; }
        private IPDConnector _connector;
        private IPDTypeCache _typecache;
    }
}
