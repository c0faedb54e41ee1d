// Stand-in for the PLM database server itself: a small object database held in memory, loaded from and written
// back to one plain XML file named by the environment variable PLM_STUB_DB, which other programs share (it takes
// in what they commit there). It keeps the objects, the users
// (objects of table "singleuser"), the schema types, the session data, the locks and the registered clients.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml.Linq;

namespace ERGOPLANDOIMPLLib
{
    internal class LockEntry
    {
        public int ClientId;
        public int Mode;
        public string User;
        public string Computer;
        public string Date;
    }

    internal class ClientSession
    {
        public int Id;
        public string User;
        public string Module;
    }

    internal class SessionEntry
    {
        public string ObjectId;
        public string Key;
        public string Name;
        public int Type;
        public string Value;
    }

    internal static class Database
    {
        public const string EnvironmentVariable = "PLM_STUB_DB";

        // server error codes (HRESULTs) the callers test for
        public const int E_FAIL = unchecked((int)0x80004005);
        public const int E_NOTFOUND = unchecked((int)0x80040364);
        public const int E_NOOBJECT = unchecked((int)0x8004082D);
        public const int E_ATTRIBUTE = unchecked((int)0x8004035E);
        public const int E_RIGHTS = unchecked((int)0x80040300);
        public const int E_LOCKED = unchecked((int)0x80040450);
        public const int E_NOTLOCKED = unchecked((int)0x80040807);
        public const int E_RELATION_EXISTS = unchecked((int)0x8004085E);
        public const int E_LOGIN = unchecked((int)0x80040301);
        public const int E_CLIENT = unchecked((int)0x80040302);
        public const int E_METHOD = unchecked((int)0x80040812);

        public static readonly Dictionary<string, DOProjectRootClass> Objects = new Dictionary<string, DOProjectRootClass>();
        public static readonly Dictionary<string, XElement> Types = new Dictionary<string, XElement>(StringComparer.OrdinalIgnoreCase);
        public static readonly Dictionary<string, string> RelationLists = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        public static readonly List<SessionEntry> Session = new List<SessionEntry>();
        public static readonly Dictionary<string, List<LockEntry>> Locks = new Dictionary<string, List<LockEntry>>();
        public static readonly Dictionary<int, ClientSession> Clients = new Dictionary<int, ClientSession>();
        public static bool ModuleAuthentication;
        public static long NextId = 1;
        public static int NextClientId = 1;
        public static ClientSession ActiveClient;
        static bool loaded;
        static string stamp;
        // objects and session entries as this program last read or wrote them (file form), by Items' keys
        static Dictionary<string, XElement> baseline;

        public static COMException Error(int hresult, string text)
        {
            return new COMException(text + " 0x" + hresult.ToString("X8"), hresult);
        }

        public static string FilePath
        {
            get
            {
                string path = Environment.GetEnvironmentVariable(EnvironmentVariable);
                if (string.IsNullOrEmpty(path))
                    throw Error(E_FAIL, "No database: environment variable " + EnvironmentVariable + " names no data file.");
                return path;
            }
        }

        /// <summary>Reads the data file the first time, and again where another program has written it since this
        /// one last read or wrote it (its write time or length differ).</summary>
        public static void EnsureLoaded()
        {
            if (!loaded)
            {
                Load();
                return;
            }
            string now = Stamp(FilePath);
            if (now != null && now != stamp)
                Refresh();
        }

        static string Stamp(string path)
        {
            var f = new FileInfo(path);
            return f.Exists ? f.LastWriteTimeUtc.Ticks + "/" + f.Length : null;
        }

        /// <summary>The objects (by id) and session entries (by object, key and value name) of the file form.</summary>
        static Dictionary<string, XElement> Items(XElement root)
        {
            var items = new Dictionary<string, XElement>();
            foreach (XElement e in root.Elements("object"))
                items[(string)e.Attribute("id")] = e;
            foreach (XElement e in root.Elements("session"))
                items[("|" + (string)e.Attribute("object") + "|" + (string)e.Attribute("key") + "|" + (string)e.Attribute("name")).ToLowerInvariant()] = e;
            return items;
        }

        /// <summary>Reads the data file. Objects already in memory keep their identity and take the stored
        /// state, so a reload also serves as rollback.</summary>
        public static void Load()
        {
            string path = FilePath;
            if (!File.Exists(path))
                throw Error(E_FAIL, "Data file '" + path + "' not found.");
            stamp = Stamp(path);
            Read(XElement.Load(path));
            baseline = Items(Snapshot());
        }

        /// <summary>Takes in what other programs committed to the data file: the objects and session entries that
        /// this program left as it last read or wrote them take the file's state; those it changed, made or deleted
        /// since (its uncommitted changes) stay as they are. Schema, relation lists and others' locks come from the file.</summary>
        static void Refresh()
        {
            string path = FilePath;
            stamp = Stamp(path);
            XElement root = XElement.Load(path);
            Dictionary<string, XElement> mine = Items(Snapshot()), theirs = Items(root);
            var own = new HashSet<string>(mine.Keys.Union(baseline.Keys).Where(k =>
                !mine.ContainsKey(k) || !baseline.ContainsKey(k) || !XNode.DeepEquals(mine[k], baseline[k])));
            root.Elements().Where(e => e.Name == "object" || e.Name == "session").Remove();
            root.Add(theirs.Where(i => !own.Contains(i.Key)).Select(i => i.Value), mine.Where(i => own.Contains(i.Key)).Select(i => i.Value));
            root.SetAttributeValue("nextid", Math.Max(NextId, (long?)root.Attribute("nextid") ?? 1));
            Read(root);
            Dictionary<string, XElement> now = Items(Snapshot());
            foreach (string k in theirs.Keys.Union(baseline.Keys).Where(k => !own.Contains(k)).ToList())
                if (now.ContainsKey(k))
                    baseline[k] = now[k];
                else
                    baseline.Remove(k);
        }

        /// <summary>Takes the database from its file form.</summary>
        static void Read(XElement root)
        {
            Types.Clear();
            RelationLists.Clear();
            Session.Clear();
            foreach (List<LockEntry> l in Locks.Values)
                l.RemoveAll(e => e.ClientId < 0);
            ModuleAuthentication = (string)root.Attribute("moduleauthentication") == "1";
            NextId = (long?)root.Attribute("nextid") ?? 1;
            foreach (XElement t in root.Elements("type"))
                Types[(string)t.Attribute("name")] = t;
            foreach (XElement r in root.Elements("relation"))
                RelationLists[(string)r.Attribute("list")] = (string)r.Attribute("table") ?? "relationship";
            var seen = new HashSet<string>();
            foreach (XElement o in root.Elements("object"))
            {
                string id = (string)o.Attribute("id");
                DOProjectRootClass obj;
                if (!Objects.TryGetValue(id, out obj))
                {
                    obj = DOProjectRootClass.Create(id, (string)o.Attribute("table"));
                    Objects[id] = obj;
                }
                obj.Table = (string)o.Attribute("table");
                obj.Deleted = false;
                seen.Add(id);
                long n = Number(id);
                if (n >= NextId)
                    NextId = n + 1;
            }
            foreach (XElement o in root.Elements("object"))
                Objects[(string)o.Attribute("id")].ReadXml(o);
            foreach (string id in Objects.Keys.ToList())
                if (!seen.Contains(id))
                {
                    Objects[id].Deleted = true;
                    Objects.Remove(id);
                }
            foreach (XElement s in root.Elements("session"))
                Session.Add(new SessionEntry
                {
                    ObjectId = (string)s.Attribute("object") ?? "",
                    Key = (string)s.Attribute("key") ?? "",
                    Name = (string)s.Attribute("name") ?? "",
                    Type = (int?)s.Attribute("type") ?? 0,
                    Value = s.Value
                });
            foreach (XElement l in root.Elements("lock"))
                LocksOf((string)l.Attribute("object")).Add(new LockEntry
                {
                    ClientId = -1,
                    Mode = (int?)l.Attribute("mode") ?? 2,
                    User = (string)l.Attribute("user") ?? "",
                    Computer = (string)l.Attribute("computer") ?? "",
                    Date = (string)l.Attribute("date") ?? ""
                });
            loaded = true;
        }

        /// <summary>Writes the whole database back to the data file (the commit), with what other programs
        /// committed to it in the meantime.</summary>
        public static void Save()
        {
            EnsureLoaded();
            string path = FilePath;
            XElement root = Snapshot();
            root.Save(path);
            stamp = Stamp(path);
            baseline = Items(root);
        }

        /// <summary>The database in its file form.</summary>
        static XElement Snapshot()
        {
            var root = new XElement("plmdatabase", new XAttribute("nextid", NextId));
            if (ModuleAuthentication)
                root.Add(new XAttribute("moduleauthentication", "1"));
            root.Add(Types.Values);
            foreach (KeyValuePair<string, string> r in RelationLists)
                root.Add(new XElement("relation", new XAttribute("list", r.Key), new XAttribute("table", r.Value)));
            foreach (DOProjectRootClass o in Objects.Values)
                root.Add(o.WriteXml());
            foreach (SessionEntry s in Session)
                root.Add(new XElement("session", new XAttribute("object", s.ObjectId), new XAttribute("key", s.Key),
                    new XAttribute("name", s.Name), new XAttribute("type", s.Type), s.Value));
            foreach (KeyValuePair<string, List<LockEntry>> l in Locks)
                foreach (LockEntry e in l.Value.Where(e => e.ClientId < 0))
                    root.Add(new XElement("lock", new XAttribute("object", l.Key), new XAttribute("mode", e.Mode),
                        new XAttribute("user", e.User), new XAttribute("computer", e.Computer), new XAttribute("date", e.Date)));
            return root;
        }

        /// <summary>The object with the id ("$id$(N)", the server's object pointer form), or with the UUID
        /// (attribute objectuuid); null if none.</summary>
        public static DOProjectRootClass Find(string id)
        {
            EnsureLoaded();
            DOProjectRootClass o;
            if (id != null && Objects.TryGetValue(id, out o))
                return o;
            Guid uuid;
            if (id != null && Guid.TryParse(id, out uuid))
                return Objects.Values.FirstOrDefault(x => Guid.TryParse(x.GetString("objectuuid"), out Guid u) && u == uuid);
            return null;
        }

        /// <summary>The number of an id of the form "$id$(N)"; 0 for any other id.</summary>
        static long Number(string id)
        {
            long n;
            if (id.StartsWith(IdPrefix, StringComparison.Ordinal) && id.EndsWith(")", StringComparison.Ordinal) &&
                long.TryParse(id.Substring(IdPrefix.Length, id.Length - IdPrefix.Length - 1), NumberStyles.Integer, CultureInfo.InvariantCulture, out n))
                return n;
            return 0;
        }

        public const string IdPrefix = "$id$(";

        /// <summary>A new object; one made after an object whose id has the server's long form
        /// "$id$(base-number#version, class)" takes that form with its own number.</summary>
        public static DOProjectRootClass NewObject(string table, string like = null)
        {
            EnsureLoaded();
            string number = (NextId++).ToString(CultureInfo.InvariantCulture);
            string id = like != null && Regex.IsMatch(like, @"-\d+#") ? Regex.Replace(like, @"-\d+#", "-" + number + "#") : IdPrefix + number + ")";
            DOProjectRootClass o = DOProjectRootClass.Create(id, table);
            o.Attributes["objectuuid"] = Guid.NewGuid().ToString();
            Objects[id] = o;
            return o;
        }

        public static IEnumerable<DOProjectRootClass> Users
        {
            get { return Objects.Values.Where(o => string.Equals(o.Table, "singleuser", StringComparison.OrdinalIgnoreCase)); }
        }

        public static DOProjectRootClass FindUser(string name)
        {
            return Users.FirstOrDefault(u => string.Equals(u.GetString("name"), name, StringComparison.OrdinalIgnoreCase));
        }

        public static ClientSession Client(int id)
        {
            ClientSession c;
            if (!Clients.TryGetValue(id, out c))
                throw Error(E_CLIENT, "Client id " + id + " is not registered.");
            ActiveClient = c;
            return c;
        }

        public static ClientSession Current
        {
            get
            {
                if (ActiveClient == null || !Clients.ContainsKey(ActiveClient.Id))
                    throw Error(E_CLIENT, "No client is registered.");
                return ActiveClient;
            }
        }

        public static List<LockEntry> LocksOf(string id)
        {
            List<LockEntry> l;
            if (!Locks.TryGetValue(id, out l))
                Locks[id] = l = new List<LockEntry>();
            return l;
        }

        /// <summary>A lock of another client that conflicts with the given mode (writes conflict with all,
        /// reads only with writes); null if none.</summary>
        public static LockEntry Conflict(string id, int clientId, int mode)
        {
            List<LockEntry> l;
            if (!Locks.TryGetValue(id, out l))
                return null;
            return l.FirstOrDefault(e => e.ClientId != clientId && ((e.Mode & 2) != 0 || (mode & 2) != 0));
        }

        /// <summary>Refuses a change of an object that another client holds a write lock on.</summary>
        public static void CheckWritable(DOProjectRootClass o)
        {
            int client = ActiveClient != null ? ActiveClient.Id : 0;
            LockEntry e = Conflict(o.Id, client, 2);
            if (e != null && (e.Mode & 2) != 0)
                throw Error(E_LOCKED, "Object '" + o.Id + "' is locked by user '" + e.User + "' on '" + e.Computer + "'.");
        }

        public static void ReleaseLocks(int clientId)
        {
            foreach (List<LockEntry> l in Locks.Values)
                l.RemoveAll(e => e.ClientId == clientId);
        }

        /// <summary>The module signature the sign-in service issues for this user on this computer.</summary>
        public static string ExpectedSignature()
        {
            using (SHA256 sha = SHA256.Create())
            {
                byte[] hash = sha.ComputeHash(Encoding.UTF8.GetBytes("E5Client|" + Environment.UserName + "|" + Environment.MachineName));
                return BitConverter.ToString(hash).Replace("-", "");
            }
        }

        /// <summary>Order of two values: numbers (also numeric texts) by value, else texts ignoring case.</summary>
        public static int Compare(object a, object b)
        {
            if (a == null || b == null)
                return (a == null ? 0 : 1) - (b == null ? 0 : 1);
            double x, y;
            if (a is IConvertible && b is IConvertible &&
                double.TryParse(Convert.ToString(a, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out x) &&
                double.TryParse(Convert.ToString(b, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out y))
                return x.CompareTo(y);
            return string.Compare(Convert.ToString(a, CultureInfo.InvariantCulture), Convert.ToString(b, CultureInfo.InvariantCulture), StringComparison.OrdinalIgnoreCase);
        }
    }
}
