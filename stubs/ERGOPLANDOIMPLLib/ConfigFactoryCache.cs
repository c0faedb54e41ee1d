// Stand-in for the configuration factory cache of the PLM database server (EPCONFIGFACTORYCACHELib): types,
// attributes, groups, pages and parent-child definitions read from the schema of the database file:
// <type name=".." base=".."><property id="n">v</property><attribute name="..">..</attribute><group ..>
// <page ..><parentchild name=".." ppr="1"><pcinfo browser="..">..</pcinfo></parentchild></type>.
// Every item answers GetProperty(n) from its <property id="n"> children (0 = its name, unset ones empty).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;
using ERGOPLANDOIMPLLib;

namespace EPCONFIGFACTORYCACHELib
{
    [ProgId("EPConfigFactoryCache.EPConfigFactoryCache")]
    internal class ConfigFactoryCacheClass : IEPConfigFactoryCache, IEPConfigFactory, IEP_ConfigurationFactory
    {
        static XElement TypeOf(string name)
        {
            Database.EnsureLoaded();
            XElement t;
            return name != null && Database.Types.TryGetValue(name, out t) ? t : null;
        }

        /// <summary>The schema type of that name; the server refuses a type its schema does not hold.</summary>
        public IEPType GetType(string type, string config)
        {
            XElement t = TypeOf(type);
            if (t == null)
                throw Database.Error(Database.E_NOTFOUND, "Type '" + type + "' not found.");
            return new SchemaItem(t);
        }

        public IEPParentChildEnum GetParentChildEnum(string type, string config)
        {
            XElement t = TypeOf(type);
            return new SchemaEnum(t == null ? new List<XElement>() : t.Elements("parentchild").ToList());
        }

        /// <summary>The parent-child definitions of the object's table that have a display entry for the browser.</summary>
        public IEPParentChildEnum GetPCEnum(IEP_BaseDataObject bdo, string type, object reserved, string browserId, int flags)
        {
            XElement t = TypeOf(type ?? bdo.GetTableName());
            return new SchemaEnum(t == null ? new List<XElement>() : t.Elements("parentchild")
                .Where(p => browserId == null || p.Elements("pcinfo").Any(i => (string)i.Attribute("browser") == browserId)).ToList());
        }

        /// <summary>The parent-child definitions of the object's table marked as process/product/resource relations.</summary>
        public IEPParentChildEnum GetPPRRelationsEnumByDO(IEP_BaseDataObject bdo, string config)
        {
            return GetPPRRelationsEnum(bdo.GetTableName(), config);
        }

        /// <summary>The parent-child definitions of a type marked as process/product/resource relations.</summary>
        public IEPParentChildEnum GetPPRRelationsEnum(string type, string config)
        {
            XElement t = TypeOf(type);
            return new SchemaEnum(t == null ? new List<XElement>() : t.Elements("parentchild").Where(p => (string)p.Attribute("ppr") == "1").ToList());
        }

        public IEP_ConfigurationFactory GetRealConfigFactory()
        {
            return this;
        }

        /// <summary>The plan types: schema types whose property 12 (is plan type) is 1.</summary>
        public IEPTypeEnum GetPlanTypeEnum(string config)
        {
            Database.EnsureLoaded();
            return new SchemaEnum(Database.Types.Values.Where(t => t.Elements("property").Any(p => (int?)p.Attribute("id") == 12 && p.Value.Trim() == "1")).ToList());
        }
    }

    internal class SchemaItem : IEPType, IEPAttribute, IEPGroup, IEPPage, IEPParentChild, IEPPCInfo
    {
        readonly XElement item;

        public SchemaItem(XElement item)
        {
            this.item = item;
        }

        public object GetProperty(int id)
        {
            XElement p = item.Elements("property").FirstOrDefault(e => (int?)e.Attribute("id") == id);
            if (p == null)
                return id == 0 ? (string)item.Attribute("name") : ""; // an unset property reads as empty, as the callers test it
            int i;
            return int.TryParse(p.Value, NumberStyles.Integer, CultureInfo.InvariantCulture, out i) ? (object)i : p.Value;
        }

        public IEPAttributeEnum GetAttributeEnum() { return new SchemaEnum(item.Elements("attribute").ToList()); }
        public IEPGroupEnum GetGroupEnum() { return new SchemaEnum(item.Elements("group").ToList()); }
        public IEPPageEnum GetPageEnum() { return new SchemaEnum(item.Elements("page").ToList()); }
        public IEPPCInfoEnum GetPCInfoEnum() { return new SchemaEnum(item.Elements("pcinfo").ToList()); }

        public IEPPCInfo GetPCInfo(string browserId)
        {
            XElement i = item.Elements("pcinfo").FirstOrDefault(e => browserId == null || (string)e.Attribute("browser") == browserId);
            return i == null ? null : new SchemaItem(i);
        }
    }

    internal class SchemaEnum : IEPAttributeEnum, IEPGroupEnum, IEPPageEnum, IEPPCInfoEnum, IEPParentChildEnum, IEPTypeEnum
    {
        readonly List<XElement> items;
        int next;

        public SchemaEnum(List<XElement> items)
        {
            this.items = items;
        }

        SchemaItem Next()
        {
            return next < items.Count ? new SchemaItem(items[next++]) : null;
        }

        IEPAttribute IEPAttributeEnum.GetSingleNext() { return Next(); }
        IEPGroup IEPGroupEnum.GetSingleNext() { return Next(); }
        IEPPage IEPPageEnum.GetSingleNext() { return Next(); }
        IEPPCInfo IEPPCInfoEnum.GetSingleNext() { return Next(); }
        IEPParentChild IEPParentChildEnum.GetSingleNext() { return Next(); }
        IEPType IEPTypeEnum.GetSingleNext() { return Next(); }
    }
}
