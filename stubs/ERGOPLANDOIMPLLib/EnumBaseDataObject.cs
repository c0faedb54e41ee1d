// Stand-in for the object enumerators of the PLM database server (IEnumBaseDataObject, IEPEnumBaseDataObject of
// ERGOPLANDOIMPLLib, EPIPDCLIENTLib and EPCONFIGFACTORYCACHELib): a snapshot of objects handed out one by one,
// null at the end.
using System.Collections.Generic;

namespace ERGOPLANDOIMPLLib
{
    internal class EnumBaseDataObject : IEPEnumBaseDataObject, EPCONFIGFACTORYCACHELib.IEnumBaseDataObject
    {
        readonly List<DOProjectRootClass> items;
        int next;

        public EnumBaseDataObject(List<DOProjectRootClass> items)
        {
            this.items = items;
        }

        public DOProjectRoot GetSingleNext()
        {
            while (next < items.Count)
            {
                DOProjectRootClass o = items[next++];
                if (!o.Deleted)
                    return o;
            }
            return null;
        }

        public int GetCount()
        {
            return items.Count;
        }

        EPCONFIGFACTORYCACHELib.IEP_BaseDataObject EPCONFIGFACTORYCACHELib.IEnumBaseDataObject.GetSingleNext()
        {
            return (DOProjectRootClass)GetSingleNext();
        }
    }
}
