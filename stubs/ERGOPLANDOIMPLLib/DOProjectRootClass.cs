// Stand-in for the business data object coclasses of ERGOPLANDOIMPLLib (DOProjectRoot, DOArchivRoot): one
// object of the PLM database with its id, table, typed attributes, named child lists, graphic matrix and
// rights. Every BDO interface of the server's libraries is served by this one class.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;

namespace ERGOPLANDOIMPLLib
{
    [ProgId("ErgoplanDOImpl.DOProjectRoot")]
    internal class DOProjectRootClass : DOWorkplace, IEPLockObject, IEPObjectRights,
        IEPGraphicData, IEPRelation, CSObjectCacheLib.ICSBaseDataObject, EPCONFIGFACTORYCACHELib.IEP_BaseDataObject
    {
        /// <summary>Table of the root object a by-ProgId request for this class returns.</summary>
        public virtual string RootTable { get { return "projectroot"; } }

        public string Id;
        public string Table;
        public bool Deleted;
        public readonly Dictionary<string, object> Attributes = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        public readonly Dictionary<string, List<DOProjectRootClass>> Lists = new Dictionary<string, List<DOProjectRootClass>>(StringComparer.OrdinalIgnoreCase);
        public readonly Dictionary<string, uint> Rights = new Dictionary<string, uint>();
        public double[] Matrix;
        // the table of the objects of each plan type (by its id) as the data file holds them
        static readonly Dictionary<string, string> PlanTypeTables = new Dictionary<string, string>();

        public static DOProjectRootClass Create(string id, string table)
        {
            DOProjectRootClass o = string.Equals(table, "archivroot", StringComparison.OrdinalIgnoreCase) ? new DOArchivRootClass() : new DOProjectRootClass();
            o.Id = id;
            o.Table = table;
            return o;
        }

        // ---- file form ----

        public void ReadXml(XElement e)
        {
            string uuid = GetString("objectuuid");
            Attributes.Clear();
            Lists.Clear();
            Rights.Clear();
            Matrix = null;
            foreach (XElement a in e.Elements("attribute"))
            {
                string type = (string)a.Attribute("type") ?? "string";
                string v = a.Value;
                object value;
                switch (type)
                {
                    case "int": value = int.Parse(v, CultureInfo.InvariantCulture); break;
                    case "double": value = double.Parse(v, CultureInfo.InvariantCulture); break;
                    case "bool": value = v == "1" || v.Equals("true", StringComparison.OrdinalIgnoreCase); break;
                    case "date": value = DateTime.Parse(v, CultureInfo.InvariantCulture); break;
                    case "object": value = Database.Objects.ContainsKey(v) ? Database.Objects[v] : null; break;
                    default: value = v; break;
                }
                if (value != null)
                    Attributes[(string)a.Attribute("name")] = value;
            }
            if (Attributes.TryGetValue("ergoplantype", out object planType) && planType is DOProjectRootClass)
                PlanTypeTables[((DOProjectRootClass)planType).Id] = Table;
            foreach (XElement l in e.Elements("list"))
                List((string)l.Attribute("name")).AddRange(l.Elements("child").Select(c => (string)c.Attribute("id"))
                    .Where(Database.Objects.ContainsKey).Select(id => Database.Objects[id]));
            foreach (XElement r in e.Elements("right"))
                Rights[(string)r.Attribute("user")] = (uint)r.Attribute("value");
            // every server object has a UUID, the same as long as the program runs
            if (!Attributes.ContainsKey("objectuuid"))
                Attributes["objectuuid"] = uuid ?? Guid.NewGuid().ToString();
            XElement g = e.Element("graphic");
            if (g != null)
                Matrix = g.Value.Split(new[] { ' ', '\t', '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries)
                    .Select(s => double.Parse(s, CultureInfo.InvariantCulture)).ToArray();
        }

        public XElement WriteXml()
        {
            var e = new XElement("object", new XAttribute("id", Id), new XAttribute("table", Table ?? ""));
            foreach (KeyValuePair<string, object> a in Attributes)
            {
                object v = a.Value;
                string type = v is int ? "int" : v is double ? "double" : v is bool ? "bool" : v is DateTime ? "date" : v is DOProjectRootClass ? "object" : "string";
                string text = v is DOProjectRootClass ? ((DOProjectRootClass)v).Id : v is bool ? ((bool)v ? "1" : "0") :
                    v is DateTime ? ((DateTime)v).ToString("o", CultureInfo.InvariantCulture) : Convert.ToString(v, CultureInfo.InvariantCulture);
                if (v is DOProjectRootClass && ((DOProjectRootClass)v).Deleted)
                    continue;
                e.Add(new XElement("attribute", new XAttribute("name", a.Key), new XAttribute("type", type), text));
            }
            foreach (KeyValuePair<string, List<DOProjectRootClass>> l in Lists)
                e.Add(new XElement("list", new XAttribute("name", l.Key), l.Value.Select(c => new XElement("child", new XAttribute("id", c.Id)))));
            foreach (KeyValuePair<string, uint> r in Rights)
                e.Add(new XElement("right", new XAttribute("user", r.Key), new XAttribute("value", r.Value)));
            if (Matrix != null)
                e.Add(new XElement("graphic", string.Join(" ", Matrix.Select(d => d.ToString("R", CultureInfo.InvariantCulture)))));
            return e;
        }

        // ---- helpers ----

        public List<DOProjectRootClass> List(string name)
        {
            List<DOProjectRootClass> l;
            if (!Lists.TryGetValue(name, out l))
                Lists[name] = l = new List<DOProjectRootClass>();
            return l;
        }

        public string GetString(string name)
        {
            object v;
            return Attributes.TryGetValue(name, out v) ? Convert.ToString(v, CultureInfo.InvariantCulture) : null;
        }

        void CheckAlive()
        {
            if (Deleted)
                throw Database.Error(Database.E_NOTFOUND, "Object '" + Id + "' has been deleted.");
        }

        static DOProjectRootClass Of(object o)
        {
            if (o == null)
                return null;
            DOProjectRootClass d = o as DOProjectRootClass;
            if (d == null)
                throw Database.Error(Database.E_FAIL, "Not an object of this database.");
            return d;
        }

        static object ToStored(object value)
        {
            if (value == null || value is DBNull)
                return null;
            if (value is DOProjectRootClass || value is string || value is bool || value is DateTime)
                return value;
            if (value is int || value is short || value is byte || value is long || value is uint || value is ushort || value is Enum)
                return Convert.ToInt32(value, CultureInfo.InvariantCulture);
            if (value is double || value is float || value is decimal)
                return Convert.ToDouble(value, CultureInfo.InvariantCulture);
            if (value is IEP_BaseDataObject)
                return Of(value);
            return Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        static bool IsRelationList(string list, out string relationTable)
        {
            return Database.RelationLists.TryGetValue(list, out relationTable);
        }

        /// <summary>The far end of an entry of a relation list (the object itself in a plain list).</summary>
        DOProjectRootClass FarEnd(string list, DOProjectRootClass entry)
        {
            string table;
            if (IsRelationList(list, out table))
                return entry.GetAttribute("relationobject2") as DOProjectRootClass;
            if (list.EndsWith("_reverse", StringComparison.OrdinalIgnoreCase) && IsRelationList(list.Substring(0, list.Length - 8), out table))
                return entry.GetAttribute("relationobject1") as DOProjectRootClass;
            return entry;
        }

        DOProjectRootClass Link(string list, DOProjectRootClass child)
        {
            Database.CheckWritable(this);
            // a sub-component item is a structure node: it is kept in the nodes list, where its parent lists them
            if (string.Equals(list, "subcompitem", StringComparison.OrdinalIgnoreCase))
                list = "nodes";
            string table;
            if (IsRelationList(list, out table))
            {
                // a relation owned by an item (a balancing's) may be there once per owner
                if (List(list).Any(r => r.GetAttribute("relationobject2") == child && r.GetAttribute("ownerergoitem") == null))
                    throw Database.Error(Database.E_RELATION_EXISTS, "The relation '" + list + "' from '" + Id + "' to '" + child.Id + "' already exists.");
                DOProjectRootClass relation = Database.NewObject(table);
                relation.Attributes["relationname"] = list;
                relation.Attributes["relationobject1"] = this;
                relation.Attributes["relationobjectsource"] = this;
                relation.Attributes["relationobject2"] = child;
                relation.Attributes["relationobjecttarget"] = child;
                List(list).Add(relation);
                child.List(list + "_reverse").Add(relation);
                return relation;
            }
            // a child added on the reverse side of a relation list: the relation runs from the child to this object
            if (list.EndsWith("_reverse", StringComparison.OrdinalIgnoreCase) && IsRelationList(list.Substring(0, list.Length - 8), out table))
                return child.Link(list.Substring(0, list.Length - 8), this);
            if (List(list).Contains(child))
                throw Database.Error(Database.E_RELATION_EXISTS, "'" + child.Id + "' is already in list '" + list + "' of '" + Id + "'.");
            List(list).Add(child);
            return child;
        }

        static EnumBaseDataObject Enum(IEnumerable<DOProjectRootClass> items)
        {
            return new EnumBaseDataObject(items.Where(o => o != null && !o.Deleted).ToList());
        }

        // ---- IEP_BaseDataObject ----

        public string GetId()
        {
            return Id;
        }

        public string GetTableName()
        {
            return Table;
        }

        public object GetAttribute(string name)
        {
            CheckAlive();
            object v;
            if (Attributes.TryGetValue(name, out v))
                return v is DOProjectRootClass && ((DOProjectRootClass)v).Deleted ? null : v;
            if (string.Equals(name, "OID", StringComparison.OrdinalIgnoreCase))
                return Id;
            if (string.Equals(name, "tablename", StringComparison.OrdinalIgnoreCase))
                return Table;
            // a structure node made as a relation of a nodes list has its target as its component
            if (string.Equals(name, "ergocompbase", StringComparison.OrdinalIgnoreCase) && GetString("relationname") == "nodes")
                return GetAttribute("relationobject2");
            return null;
        }

        public void SetAttribute(string name, object value)
        {
            CheckAlive();
            Database.CheckWritable(this);
            object v = ToStored(value);
            if (v == null)
                Attributes.Remove(name);
            else
                Attributes[name] = v;
        }

        /// <summary>Values of the named attributes as rows [name, value].</summary>
        public Array GetAttributes(ref Array names)
        {
            CheckAlive();
            var result = new object[names.Length, 2];
            int i = 0;
            foreach (object n in names)
            {
                result[i, 0] = n;
                result[i, 1] = GetAttribute(Convert.ToString(n, CultureInfo.InvariantCulture));
                i++;
            }
            return result;
        }

        /// <summary>Writes rows [name, value]; returns rows [name, status], status 0 when written.</summary>
        public Array SetAttributes(ref Array values)
        {
            CheckAlive();
            Database.CheckWritable(this);
            int rows = values.GetLength(0);
            int lo = values.GetLowerBound(0), col = values.GetLowerBound(1);
            var result = new object[rows, 2];
            for (int i = 0; i < rows; i++)
            {
                object name = values.GetValue(lo + i, col);
                result[i, 0] = name;
                try
                {
                    SetAttribute(Convert.ToString(name, CultureInfo.InvariantCulture), values.GetValue(lo + i, col + 1));
                    result[i, 1] = 0;
                }
                catch (COMException e)
                {
                    result[i, 1] = e.ErrorCode;
                }
            }
            return result;
        }

        public int GetListCount(string list)
        {
            CheckAlive();
            List<DOProjectRootClass> l;
            return Lists.TryGetValue(list, out l) ? l.Count(o => !o.Deleted) : 0;
        }

        public IEPEnumBaseDataObject GetChildren(string list)
        {
            CheckAlive();
            // the parent components: those that hold this one in a structure node of their nodes list (none: no list)
            if (string.Equals(list, "parentcomponents", StringComparison.OrdinalIgnoreCase))
            {
                List<DOProjectRootClass> parents = Database.Objects.Values.Where(p => p.Lists.TryGetValue("nodes", out List<DOProjectRootClass> n) && n.Any(c => c.Component() == this)).ToList();
                return parents.Count == 0 ? null : Enum(parents);
            }
            List<DOProjectRootClass> l;
            return Enum(Lists.TryGetValue(list, out l) ? l : Enumerable.Empty<DOProjectRootClass>());
        }

        /// <summary>The children of the list and, depth first, theirs in the list of the same name.</summary>
        public IEPEnumBaseDataObject GetAllChildren(string list)
        {
            CheckAlive();
            var all = new List<DOProjectRootClass>();
            var stack = new Stack<DOProjectRootClass>();
            stack.Push(this);
            while (stack.Count > 0)
            {
                List<DOProjectRootClass> l;
                if (!stack.Pop().Lists.TryGetValue(list, out l))
                    continue;
                foreach (DOProjectRootClass c in l.Where(c => !c.Deleted && !all.Contains(c)).Reverse())
                {
                    all.Add(c);
                    stack.Push(c);
                }
            }
            return Enum(all);
        }

        public IEPEnumBaseDataObject GetChildrenSorted(string list, string attribute, int order)
        {
            CheckAlive();
            List<DOProjectRootClass> l;
            var items = (Lists.TryGetValue(list, out l) ? l : new List<DOProjectRootClass>()).Where(o => !o.Deleted).ToList();
            var sorted = items.OrderBy(o => o.GetAttribute(attribute), Comparer<object>.Create(Database.Compare)).ToList();
            if (order == 0)
                sorted.Reverse();
            return Enum(sorted);
        }

        public DOProjectRootClass GetChild(string list, string id)
        {
            CheckAlive();
            List<DOProjectRootClass> l;
            if (!Lists.TryGetValue(list, out l))
                return null;
            return l.Where(o => !o.Deleted).Select(o => o.Id == id ? o : FarEnd(list, o)).FirstOrDefault(o => o != null && o.Id == id);
        }

        public DOProjectRootClass NewChild(string list, string type)
        {
            CheckAlive();
            Database.CheckWritable(this);
            // a type that names a plan type makes an object of that plan type, in the table of its other objects (with none
            // left, in that of those the data file held)
            DOProjectRootClass planType = Database.Objects.Values.FirstOrDefault(o => !o.Deleted && o.Table == "ergoplantype" && o.GetString("name") == type);
            DOProjectRootClass child = Database.NewObject(planType == null ? type : Database.Objects.Values
                .Where(o => !o.Deleted && o.Attributes.ContainsKey("ergoplantype") && o.Attributes["ergoplantype"] == planType).Select(o => o.Table).FirstOrDefault()
                ?? (PlanTypeTables.TryGetValue(planType.Id, out string table) ? table : type));
            if (planType != null)
                child.Attributes["ergoplantype"] = planType;
            // the owner of a new object is the object it was made in
            child.Attributes["dodefaultimpl"] = this;
            return Link(list, child);
        }

        public DOProjectRootClass AddChild(string list, IEP_BaseDataObject child)
        {
            CheckAlive();
            DOProjectRootClass c = Of(child);
            if (c == null || c.Deleted)
                throw Database.Error(Database.E_NOTFOUND, "No object to add to list '" + list + "'.");
            DOProjectRootClass added = Link(list, c);
            // a change order linked to a status list of a calc model is valid again
            if (list.StartsWith("sb_", StringComparison.OrdinalIgnoreCase))
                List("invalidchangeorders").Remove(c);
            return added;
        }

        public void RemoveChild(string list, IEP_BaseDataObject child)
        {
            CheckAlive();
            Database.CheckWritable(this);
            DOProjectRootClass c = Of(child);
            List<DOProjectRootClass> l;
            if (c == null || !Lists.TryGetValue(list, out l))
                throw Database.Error(Database.E_NOTFOUND, "List '" + list + "' of '" + Id + "' does not hold the object.");
            DOProjectRootClass entry = l.FirstOrDefault(o => o == c) ?? l.FirstOrDefault(o => FarEnd(list, o) == c);
            if (entry == null)
                throw Database.Error(Database.E_NOTFOUND, "List '" + list + "' of '" + Id + "' does not hold '" + c.Id + "'.");
            l.Remove(entry);
            if (entry != c)
                entry.Delete(EPDeleteOptions.ceDBDeleteNone);
        }

        public void RemoveChildren(string list, IEnumBaseDataObject children)
        {
            if (children == null)
                return;
            for (DOProjectRoot c = children.GetSingleNext(); c != null; c = children.GetSingleNext())
                RemoveChild(list, c);
        }

        /// <summary>Copies the object with the objects it owns (whose dodefaultimpl it is) in its attributes and child lists
        /// (option 8: all its children and the components of its structure nodes, copied the same way, but no relation an
        /// item owns) into the list in which the new parent holds the original, else the one that holds it in its present
        /// parent. Where a structure node holds the original (as its ergocompbase), the copy is linked as a child and the
        /// link returned; with option 8 and no new parent, a structure node of the copy that no component holds.</summary>
        public DOProjectRootClass Copy(int options, IEP_BaseDataObject newParent)
        {
            CheckAlive();
            Database.CheckWritable(this);
            DOProjectRootClass parent = Of(newParent);
            if (parent != null)
                Database.CheckWritable(parent);
            DOProjectRootClass copy = CopyOf(this, (options & 8) != 0);
            if (parent != null)
            {
                var held = new[] { parent }.Concat(Database.Objects.Values).SelectMany(p => p.Lists).SelectMany(l => l.Value.Select(c => new { List = l.Key, Entry = c }))
                    .FirstOrDefault(h => h.Entry == this || h.Entry.Component() == this);
                if (held != null && held.Entry != this)
                    return parent.Link(held.List, copy);
                parent.List(held == null ? Table : held.List).Add(copy);
            }
            else if ((options & 8) != 0)
            {
                // a component copied with its children into no parent stands in a structure node that no component holds
                DOProjectRootClass node = Database.NewObject("ergocompstructure");
                node.Attributes["ergocompbase"] = copy;
                return node;
            }
            return copy;
        }

        // the copy; the copies made with it refer to each other where the originals did
        static DOProjectRootClass CopyOf(DOProjectRootClass o, bool deep)
        {
            var copies = new Dictionary<DOProjectRootClass, DOProjectRootClass>();
            DOProjectRootClass copy = CopyOf(o, deep, copies);
            foreach (DOProjectRootClass c in copies.Values)
                foreach (KeyValuePair<string, object> a in c.Attributes.ToList())
                    if (a.Value is DOProjectRootClass && copies.ContainsKey((DOProjectRootClass)a.Value))
                        c.Attributes[a.Key] = copies[(DOProjectRootClass)a.Value];
            return copy;
        }

        // each object once
        static DOProjectRootClass CopyOf(DOProjectRootClass o, bool deep, Dictionary<DOProjectRootClass, DOProjectRootClass> copies)
        {
            DOProjectRootClass copy;
            if (copies.TryGetValue(o, out copy))
                return copy;
            copies[o] = copy = Database.NewObject(o.Table, o.Id);
            foreach (KeyValuePair<string, object> a in o.Attributes)
                if (a.Key != "objectuuid")
                    copy.Attributes[a.Key] = Owns(o, a.Value) ? CopyOf((DOProjectRootClass)a.Value, deep, copies) : a.Value;
            foreach (KeyValuePair<string, List<DOProjectRootClass>> l in o.Lists)
                copy.List(l.Key).AddRange(l.Value.Where(c => !c.Deleted && (deep ? c.GetAttribute("ownerergoitem") == null : Owns(o, c))).Select(c => CopyOf(c, deep, copies)));
            if (deep && o.Component() is DOProjectRootClass)
                CopyOf((DOProjectRootClass)o.Component(), deep, copies);
            foreach (KeyValuePair<string, uint> r in o.Rights)
                copy.Rights[r.Key] = r.Value;
            copy.Matrix = o.Matrix == null ? null : (double[])o.Matrix.Clone();
            return copy;
        }

        // the object is the owner (dodefaultimpl) of the other
        static bool Owns(DOProjectRootClass o, object other)
        {
            DOProjectRootClass d = other as DOProjectRootClass;
            return d != null && !d.Deleted && d.Attributes.ContainsKey("dodefaultimpl") && d.Attributes["dodefaultimpl"] == o;
        }

        public void Delete(EPDeleteOptions options = EPDeleteOptions.ceDBDeleteNone)
        {
            CheckAlive();
            Database.CheckWritable(this);
            Deleted = true;
            Database.Objects.Remove(Id);
            foreach (DOProjectRootClass p in Database.Objects.Values)
                foreach (List<DOProjectRootClass> l in p.Lists.Values)
                    l.Remove(this);
            foreach (KeyValuePair<string, List<DOProjectRootClass>> l in Lists)
            {
                string table;
                bool relations = IsRelationList(l.Key, out table) || l.Key.EndsWith("_reverse", StringComparison.OrdinalIgnoreCase);
                foreach (DOProjectRootClass c in l.Value.ToList())
                {
                    if (c.Deleted)
                        continue;
                    // relation objects of this object go with it; children only on cascade and when unused elsewhere
                    if (relations || ((options & EPDeleteOptions.EP_DP_CASCADE) != 0 && !Database.Objects.Values.Any(p => p.Lists.Values.Any(x => x.Contains(c)))))
                        c.Delete(options);
                }
            }
            if ((options & EPDeleteOptions.ceDBDeleteRelationships) != 0)
                foreach (DOProjectRootClass r in Database.Objects.Values.Where(r => r.Attributes.Values.Contains(this) && r.Attributes.ContainsKey("relationname")).ToList())
                    if (!r.Deleted)
                        r.Delete(EPDeleteOptions.ceDBDeleteNone);
            Database.Locks.Remove(Id);
        }

        /// <summary>The objects that hold this one in one of their child lists, itself or in a structure node (whose
        /// ergocompbase it is).</summary>
        public IEPEnumBaseDataObject FindUsage()
        {
            CheckAlive();
            return Enum(Database.Objects.Values.Where(p => p.Lists.Values.Any(l => l.Any(c => c == this || c.Component() == this))));
        }

        // the component of a structure node (null for another object)
        object Component()
        {
            return Deleted ? null : GetAttribute("ergocompbase");
        }

        /// <summary>Server methods of the change-order handling, run on a calc model.</summary>
        public void ExecuteServerMethod(string name)
        {
            CheckAlive();
            switch (name)
            {
                case "invalidate_all_changeorders":
                    // every change order linked to a status list stays invalid until the import links it again
                    Database.CheckWritable(this);
                    foreach (string list in Lists.Keys.Where(k => k.StartsWith("sb_", StringComparison.OrdinalIgnoreCase)).ToList())
                    {
                        foreach (DOProjectRootClass co in Lists[list].Where(c => !c.Deleted && !List("invalidchangeorders").Contains(c)).ToList())
                            List("invalidchangeorders").Add(co);
                        Lists[list].Clear();
                    }
                    break;
                case "changeorder_garbage_collection":
                    Database.CheckWritable(this);
                    foreach (DOProjectRootClass co in List("invalidchangeorders").ToList())
                        if (!co.Deleted)
                            co.Delete(EPDeleteOptions.ceDBDeleteRelationships);
                    Lists.Remove("invalidchangeorders");
                    break;
                default:
                    throw Database.Error(Database.E_METHOD, "Server method '" + name + "' does not exist.");
            }
        }

        public void CommitTransaction()
        {
            Database.Save();
        }

        public void RollbackTransaction()
        {
            Database.Load();
        }

        // ---- IEPLockObject ----

        public EPLockInfo LockObjectEx(EPIPDCLIENTLib.EPLockMode mode)
        {
            CheckAlive();
            ClientSession client = Database.Current;
            LockEntry held = Database.Conflict(Id, client.Id, (int)mode);
            if (held != null)
                return Info(held);
            List<LockEntry> locks = Database.LocksOf(Id);
            LockEntry own = locks.FirstOrDefault(e => e.ClientId == client.Id);
            if (own == null)
                locks.Add(own = new LockEntry { ClientId = client.Id, User = client.User, Computer = Environment.MachineName,
                    Date = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) });
            own.Mode |= (int)mode;
            return new EPLockInfo { bstrObjectId = Id, lClientId = client.Id };
        }

        public void UnlockObject(EPIPDCLIENTLib.EPLockMode mode, int unlockNow)
        {
            ClientSession client = Database.Current;
            List<LockEntry> locks;
            LockEntry own = Database.Locks.TryGetValue(Id, out locks) ? locks.FirstOrDefault(e => e.ClientId == client.Id) : null;
            if (own == null)
                throw Database.Error(Database.E_NOTLOCKED, "Object '" + Id + "' is not locked.");
            locks.Remove(own);
        }

        /// <summary>The lock another client holds on the object (lLockMode 0 when there is none).</summary>
        public EPLockInfo IsObjectLocked
        {
            get
            {
                int client = Database.ActiveClient != null ? Database.ActiveClient.Id : 0;
                LockEntry held = Database.Conflict(Id, client, 2);
                return held != null ? Info(held) : new EPLockInfo { bstrObjectId = Id };
            }
        }

        EPLockInfo Info(LockEntry e)
        {
            return new EPLockInfo { lLockMode = e.Mode, lClientId = e.ClientId, bstrObjectId = Id, bstrUserName = e.User,
                bstrComputerName = e.Computer, bstrLockDate = e.Date };
        }

        // ---- IEPObjectRights ----

        /// <summary>The rights of the logged-in user; an object that lists no rights is open to everyone.</summary>
        public uint GetAllRights()
        {
            CheckAlive();
            if (Rights.Count == 0)
                return 1006;
            DOProjectRootClass user = Database.FindUser(Database.Current.User);
            uint r;
            return user != null && Rights.TryGetValue(user.Id, out r) ? r : 0;
        }

        public IEPEnumBaseDataObject GetRightSubjects()
        {
            CheckAlive();
            return Enum(Rights.Keys.Select(Database.Find));
        }

        // ---- IEPGraphicData ----

        public void GetAllGraphicAttributesVB(tagConstGraphicInfoLevel level, ref int count, ref tagEPGraphicInformation info)
        {
            CheckAlive();
            count = Matrix == null ? (int)tagEPGraphicRetCodes.EPGraphicRetCodeNoData : (int)tagEPGraphicRetCodes.EPGraphicRetCodeOK;
            if (Matrix != null)
                info.dblMatrix = (double[])Matrix.Clone();
        }

        /// <summary>Writes the matrix; count returns the number of graphic records written (one).</summary>
        public void SetAllGraphicAttributes(int level, ref int count, ref tagEPGraphicInformation info)
        {
            CheckAlive();
            Database.CheckWritable(this);
            Matrix = info.dblMatrix == null ? null : (double[])info.dblMatrix.Clone();
            count = 1;
        }

        // ---- IEPRelation ----

        public DOProjectRootClass CreateRelationshipWithOwner(string list, IEP_BaseDataObject source, IEP_BaseDataObject target)
        {
            CheckAlive();
            DOProjectRootClass relation = Of(source).Link(list, Of(target));
            relation.Attributes["ownerergoitem"] = this;
            return relation;
        }

        // ---- ICSBaseDataObject: the client cache object and the server object are the same here ----

        public DOProjectRoot GetServerObject()
        {
            return this;
        }

        // ---- explicit forms of the interfaces ----
        IEPEnumBaseDataObject IEP_BaseDataObject.GetChildren(string list) { return GetChildren(list); }
        DOProjectRoot IEP_BaseDataObject.GetChild(string list, string id) { return GetChild(list, id); }
        DOProjectRoot IEP_BaseDataObject.NewChild(string list, string type) { return NewChild(list, type); }
        DOProjectRoot IEP_BaseDataObject.AddChild(string list, IEP_BaseDataObject child) { return AddChild(list, child); }
        DOProjectRoot IEP_BaseDataObject.Copy(int options, IEP_BaseDataObject newParent) { return Copy(options, newParent); }
        DOProjectRoot IEPRelation.CreateRelationshipWithOwner(string list, IEP_BaseDataObject source, IEP_BaseDataObject target) { return CreateRelationshipWithOwner(list, source, target); }

        // ---- the object-cache view (EPCONFIGFACTORYCACHELib) of the same object ----

        /// <summary>The type name: the object's plan type when it names one, else its table.</summary>
        public string GetTypeName()
        {
            return GetString("configtypename") ?? Table;
        }

        /// <summary>1 when the table or one of its base classes (schema: type/@base) is the given class.</summary>
        public int IsDerivedFromClass2(string className)
        {
            var seen = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            for (string t = Table; t != null && seen.Add(t);)
            {
                if (string.Equals(t, className, StringComparison.OrdinalIgnoreCase))
                    return 1;
                XElement type;
                t = Database.Types.TryGetValue(t, out type) ? (string)type.Attribute("base") : null;
            }
            return 0;
        }

        void EPCONFIGFACTORYCACHELib.IEP_BaseDataObject.Delete(EPCONFIGFACTORYCACHELib.EPDeleteOptions options) { Delete((EPDeleteOptions)(int)options); }
        EPCONFIGFACTORYCACHELib.IEnumBaseDataObject EPCONFIGFACTORYCACHELib.IEP_BaseDataObject.GetChildren(string list) { return (EnumBaseDataObject)GetChildren(list); }
        EPCONFIGFACTORYCACHELib.IEP_BaseDataObject EPCONFIGFACTORYCACHELib.IEP_BaseDataObject.NewChild(string list, string type) { return NewChild(list, type); }
        EPCONFIGFACTORYCACHELib.IEP_BaseDataObject EPCONFIGFACTORYCACHELib.IEP_BaseDataObject.AddChild(string list, EPCONFIGFACTORYCACHELib.IEP_BaseDataObject child) { return AddChild(list, (IEP_BaseDataObject)child); }
        EPCONFIGFACTORYCACHELib.IEnumBaseDataObject EPCONFIGFACTORYCACHELib.IEP_BaseDataObject.FindUsage() { return (EnumBaseDataObject)FindUsage(); }
        EPCONFIGFACTORYCACHELib.IEP_BaseDataObject EPCONFIGFACTORYCACHELib.IEP_BaseDataObject.Copy(int options, EPCONFIGFACTORYCACHELib.IEP_BaseDataObject newParent) { return Copy(options, (IEP_BaseDataObject)newParent); }
    }

    [ProgId("ErgoplanDOImpl.DOArchivRoot")]
    internal class DOArchivRootClass : DOProjectRootClass
    {
        public override string RootTable { get { return "archivroot"; } }
    }
}
