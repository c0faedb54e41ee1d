// Stand-in for the configuration factory of the PLM database server (ERGOPLANDOIMPLLib.EPConfigFactory with
// EPIPDCLIENTLib.IEPType / IEPAttribute / IEPAttributeTypeEnum / IEPAttributeType): the schema types of the
// database file, <type name=".."><attribute name=".."><property id="n">v</property><value name=".." value=".."
// ishidden="0"/></attribute></type>.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using ERGOPLANDOIMPLLib;

namespace EPIPDCLIENTLib
{
    internal class ConfigFactory : EPConfigFactory
    {
        /// <summary>The schema type of that name, or null.</summary>
        public IEPType GetType(string type, string config)
        {
            XElement t;
            return type != null && Database.Types.TryGetValue(type, out t) ? new SchemaType(t) : null;
        }
    }

    internal class SchemaType : IEPType
    {
        readonly XElement type;

        public SchemaType(XElement type)
        {
            this.type = type;
        }

        public IEPAttribute GetAttribute(string name)
        {
            XElement a = type.Elements("attribute").FirstOrDefault(e => string.Equals((string)e.Attribute("name"), name, StringComparison.OrdinalIgnoreCase));
            return a == null ? null : new SchemaAttribute(a);
        }
    }

    internal class SchemaAttribute : IEPAttribute
    {
        readonly XElement attribute;

        public SchemaAttribute(XElement attribute)
        {
            this.attribute = attribute;
        }

        /// <summary>Property n of the attribute (0 = its name), a number when it reads as one; null if unset.</summary>
        public object GetProperty(int id)
        {
            XElement p = attribute.Elements("property").FirstOrDefault(e => (int?)e.Attribute("id") == id);
            if (p == null)
                return id == 0 ? (string)attribute.Attribute("name") : null;
            double d;
            return double.TryParse(p.Value, NumberStyles.Float, CultureInfo.InvariantCulture, out d) ? (object)d : p.Value;
        }

        public IEPAttributeTypeEnum GetAttributeTypeEnum()
        {
            return new AttributeValues(attribute.Elements("value").ToList());
        }
    }

    internal class AttributeValues : IEPAttributeTypeEnum
    {
        readonly List<XElement> values;
        int next;

        public AttributeValues(List<XElement> values)
        {
            this.values = values;
        }

        public IEPAttributeType GetSingleNext()
        {
            return next < values.Count ? new AttributeValue(values[next++]) : null;
        }
    }

    internal class AttributeValue : IEPAttributeType
    {
        readonly XElement value;

        public AttributeValue(XElement value)
        {
            this.value = value;
        }

        public object Get(string property)
        {
            return (string)value.Attribute(property);
        }
    }
}
