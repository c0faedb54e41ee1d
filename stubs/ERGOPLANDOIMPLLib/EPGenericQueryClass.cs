// Stand-in for the generic query coclass of ERGOPLANDOIMPLLib (ProgId ErgoplanDOImpl.EPGenericQuery): searches
// one table of the PLM database by attribute criteria (operators = != < <= > >=, case-sensitive forms, AND/OR
// with brackets, * and ? as wildcards in texts), sub-queries on object attributes, an order attribute, and objects by id.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;

namespace ERGOPLANDOIMPLLib
{
    [ProgId("ErgoplanDOImpl.EPGenericQuery")]
    internal class EPGenericQueryClass : EPGenericQuery
    {
        class Criterion
        {
            public string Attribute;
            public int Op;
            public object Value;
            public EPGenericQueryClass SubQuery;
            public int Catenation;
        }

        readonly List<Criterion> criteria = new List<Criterion>();
        string table;
        string orderAttribute;
        int order = 1;

        public void ResetSearch(int catenation = 0)
        {
            criteria.Clear();
            table = null;
            orderAttribute = null;
            order = 1;
        }

        public void SetSearchTable(string table)
        {
            this.table = table;
        }

        public void SetSearchAttribute(string attribute, long op, object value, int catenation = 1)
        {
            criteria.Add(new Criterion { Attribute = attribute, Op = (int)op, Value = value, Catenation = catenation });
        }

        public void SetSearchCatenation(int catenation)
        {
            if (criteria.Count > 0)
                criteria[criteria.Count - 1].Catenation = catenation;
        }

        public void SetSubQuery(string attribute, int op, EPGenericQuery query, int catenation = 1)
        {
            EPGenericQueryClass sub = query as EPGenericQueryClass;
            if (sub == null)
                throw Database.Error(Database.E_FAIL, "The sub-query is not a query of this server.");
            criteria.Add(new Criterion { Attribute = attribute, Op = op, SubQuery = sub, Catenation = catenation });
        }

        public void GetSubQuery(out EPGenericQuery query)
        {
            query = new EPGenericQueryClass();
        }

        public void SetOrderAttribute(string attribute, int order = 1)
        {
            orderAttribute = attribute;
            this.order = order;
        }

        public IEPEnumBaseDataObject GetSearchResult()
        {
            return new EnumBaseDataObject(Search());
        }

        List<DOProjectRootClass> Search()
        {
            Database.EnsureLoaded();
            if (string.IsNullOrEmpty(table))
                throw Database.Error(Database.E_FAIL, "No search table set.");
            List<DOProjectRootClass> found = Database.Objects.Values
                .Where(o => string.Equals(o.Table, table, StringComparison.OrdinalIgnoreCase) && Matches(o)).ToList();
            if (orderAttribute != null)
            {
                found = found.OrderBy(o => o.GetAttribute(orderAttribute), Comparer<object>.Create(Database.Compare)).ToList();
                if (order <= 0)
                    found.Reverse();
            }
            return found;
        }

        // ---- evaluation: each criterion's catenation code joins it to the next one: 1 AND, 2 OR, 16 XOR;
        // 4 opens a bracket before the next criterion, 8 closes one after this criterion ----

        bool Matches(DOProjectRootClass o)
        {
            if (criteria.Count == 0)
                return true;
            var tokens = new List<object>();
            for (int i = 0; i < criteria.Count; i++)
            {
                tokens.Add(criteria[i]);
                int cat = criteria[i].Catenation;
                if ((cat & 8) != 0)
                    tokens.Add(")");
                if (i == criteria.Count - 1)
                    break;
                tokens.Add((cat & 16) != 0 ? "XOR" : (cat & 3) == 2 ? "OR" : "AND");
                if ((cat & 4) != 0)
                    tokens.Add("(");
            }
            int pos = 0;
            return Or(o, tokens, ref pos);
        }

        bool Or(DOProjectRootClass o, List<object> t, ref int pos)
        {
            bool v = Xor(o, t, ref pos);
            while (pos < t.Count && "OR".Equals(t[pos]))
            {
                pos++;
                v |= Xor(o, t, ref pos);
            }
            return v;
        }

        bool Xor(DOProjectRootClass o, List<object> t, ref int pos)
        {
            bool v = And(o, t, ref pos);
            while (pos < t.Count && "XOR".Equals(t[pos]))
            {
                pos++;
                v ^= And(o, t, ref pos);
            }
            return v;
        }

        bool And(DOProjectRootClass o, List<object> t, ref int pos)
        {
            bool v = Term(o, t, ref pos);
            while (pos < t.Count && "AND".Equals(t[pos]))
            {
                pos++;
                v &= Term(o, t, ref pos);
            }
            return v;
        }

        bool Term(DOProjectRootClass o, List<object> t, ref int pos)
        {
            if ("(".Equals(t[pos]))
            {
                pos++;
                bool v = Or(o, t, ref pos);
                if (pos < t.Count && ")".Equals(t[pos]))
                    pos++;
                return v;
            }
            bool r = Test(o, (Criterion)t[pos++]);
            while (pos < t.Count && ")".Equals(t[pos]) && !InBracket(t, pos))
                pos++; // a closing bracket without an opening one
            return r;
        }

        static bool InBracket(List<object> t, int pos)
        {
            int depth = 0;
            for (int i = 0; i < pos; i++)
                depth += "(".Equals(t[i]) ? 1 : ")".Equals(t[i]) ? -1 : 0;
            return depth > 0;
        }

        static bool Test(DOProjectRootClass o, Criterion c)
        {
            object actual = o.GetAttribute(c.Attribute);
            int op = c.Op & ~8;
            bool caseSensitive = (c.Op & 8) != 0;
            if (c.SubQuery != null)
            {
                bool contained = actual is DOProjectRootClass && c.SubQuery.Search().Contains((DOProjectRootClass)actual);
                return op == 2 ? !contained : contained;
            }
            int cmp;
            object wanted = c.Value;
            if (actual is DOProjectRootClass && wanted is string)
                actual = ((DOProjectRootClass)actual).Id; // an object compared with a text is compared by its id
            if (wanted is IEP_BaseDataObject || actual is DOProjectRootClass)
                cmp = ReferenceEquals(actual, wanted) || (actual == null && IsEmpty(wanted)) ? 0 : 1;
            else if (wanted is string && ((string)wanted).IndexOfAny(new[] { '*', '?' }) >= 0 && (op == 0 || op == 1 || op == 2))
                cmp = Regex.IsMatch(Text(actual), "^" + Regex.Escape((string)wanted).Replace("\\*", ".*").Replace("\\?", ".") + "$",
                    caseSensitive ? RegexOptions.None : RegexOptions.IgnoreCase) ? 0 : 1; // * and ? are wildcards
            else if (caseSensitive)
                cmp = string.CompareOrdinal(Text(actual), Text(wanted));
            else if (IsEmpty(wanted))
                cmp = IsEmpty(actual) ? 0 : 1;
            else if ((op <= 2) && (actual is string || wanted is string))
                cmp = string.Compare(Text(actual), Text(wanted), StringComparison.OrdinalIgnoreCase); // texts are equal as texts
            else
                cmp = Database.Compare(actual ?? "", wanted);
            switch (op)
            {
                case 0:
                case 1: return cmp == 0;
                case 2: return cmp != 0;
                case 3: return cmp < 0;
                case 4: return cmp <= 0;
                case 5: return cmp > 0;
                case 6: return cmp >= 0;
                default: throw Database.Error(Database.E_FAIL, "Unknown search operator " + c.Op + ".");
            }
        }

        static bool IsEmpty(object v)
        {
            return v == null || v is DBNull || (v is string && ((string)v).Length == 0);
        }

        static string Text(object v)
        {
            return Convert.ToString(v, CultureInfo.InvariantCulture) ?? "";
        }

        /// <summary>The object with the id; an object given instead of an id stands for its own id.</summary>
        public object GetObjectById(object id)
        {
            IEP_BaseDataObject bdo = id as IEP_BaseDataObject;
            DOProjectRootClass o = Database.Find(bdo != null ? bdo.GetId() : Convert.ToString(id, CultureInfo.InvariantCulture));
            if (o == null)
                throw Database.Error(Database.E_NOOBJECT, "Object '" + id + "' not found.");
            return o;
        }

        /// <summary>The object of the table (or a table derived from it; every one derives from dodefaultimpl)
        /// whose attribute objectuuid is the given id.</summary>
        public object GetObjectByUUID(string uuid, string table)
        {
            Database.EnsureLoaded();
            DOProjectRootClass o = Database.Find(uuid);
            return o != null && (table == null || string.Equals(table, "dodefaultimpl", StringComparison.OrdinalIgnoreCase) || o.IsDerivedFromClass2(table) != 0) ? o : null;
        }
    }
}
