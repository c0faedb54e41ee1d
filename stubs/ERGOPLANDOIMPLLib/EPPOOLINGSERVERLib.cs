// Stand-in for the EPPOOLINGSERVERLib and IPDSERVERLib COM type libraries of the PLM database server: the
// pooling server the IPD connector (023) logs in through, with client registration checked against the database's
// users, server objects by class id, and the lock manager (a lock another client holds is refused).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using ERGOPLANDOIMPLLib;

namespace EPPOOLINGSERVERLib
{
    public enum EPDCOMConnectionMode { EPDCOMDefault = 0 }

    public struct tagEPInfoProvidedClient
    {
        public string bstrMachine;
        public string bstrProcessId;
    }

    public struct tagEPClientInfo
    {
        public string bstrComputerName;
        public string bstrUserName;
        public string bstrPWD;
        public string bstrTransactionName;
        public int bSuperUserTask;
        public uint ulProcessID;
    }

    public interface IEPServerConnection
    {
        void Terminate();
    }

    public interface IEPClientRegistrationInfo
    {
        int GetClientId();
    }

    internal class ClientRegistrationInfo : IEPClientRegistrationInfo
    {
        readonly int id;

        public ClientRegistrationInfo(int id)
        {
            this.id = id;
        }

        public int GetClientId()
        {
            return id;
        }
    }

    internal static class ClassIds
    {
        /// <summary>The class id of a server class: its Guid attribute, else one made from its name (Mono gives
        /// Guid.Empty to every class without the attribute).</summary>
        public static Guid ClassId(this Type t)
        {
            if (t.GUID != Guid.Empty)
                return t.GUID;
            using (var md5 = System.Security.Cryptography.MD5.Create())
                return new Guid(md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(t.FullName)));
        }
    }

    /// <summary>The pooling server; it serves as the IPD server and its lock manager for the connections it opens.</summary>
    public class EPPoolingServerClass : IEPServerConnection, IPDSERVERLib.IEPIPDServer, IPDSERVERLib.IEPIPDServerLockMng
    {
        readonly List<int> clients = new List<int>();

        public int IsClientModuleAuthenticationEnabled()
        {
            Database.EnsureLoaded();
            return Database.ModuleAuthentication ? 1 : 0;
        }

        /// <summary>Ends the connection: the clients registered through it are unregistered.</summary>
        public void Terminate()
        {
            foreach (int id in clients.ToList())
                Unregister(id);
        }

        public IEPClientRegistrationInfo Register(tagEPClientInfo info)
        {
            Database.EnsureLoaded();
            DOProjectRootClass u = Database.FindUser(info.bstrUserName);
            if (u == null || (u.GetString("password") ?? "") != (info.bstrPWD ?? ""))
                throw Database.Error(Database.E_LOGIN, "Login failed for user '" + info.bstrUserName + "'.");
            var c = new ClientSession { Id = Database.NextClientId++, User = u.GetString("name"), Module = info.bstrTransactionName };
            Database.Clients[c.Id] = c;
            Database.ActiveClient = c;
            clients.Add(c.Id);
            return new ClientRegistrationInfo(c.Id);
        }

        public void Unregister(int clientId)
        {
            Database.Client(clientId);
            Database.ReleaseLocks(clientId);
            Database.Clients.Remove(clientId);
            clients.Remove(clientId);
            Database.ActiveClient = null;
        }

        static Type ServerClass(Func<Type, bool> match, string what)
        {
            Type t = typeof(Database).Assembly.GetTypes().FirstOrDefault(x => x.GetCustomAttributes(typeof(ProgIdAttribute), false).Length > 0 && match(x));
            if (t == null)
                throw Database.Error(EPIPDCLIENTLib.EPIPDClientClass.REGDB_E_CLASSNOTREG, "Class " + what + " is not registered.");
            return t;
        }

        public Guid GetServerClassId(string progId)
        {
            return ServerClass(t => t.GetCustomAttributes(typeof(ProgIdAttribute), false).Cast<ProgIdAttribute>()
                .Any(p => string.Equals(p.Value, progId, StringComparison.OrdinalIgnoreCase)), "'" + progId + "'").ClassId();
        }

        public object GetComObjectSlow(int clientId, ref Guid clsid, uint flags, ref IPDSERVERLib.tagComObjectParam param)
        {
            Database.Client(clientId);
            Guid id = clsid;
            object created = Activator.CreateInstance(ServerClass(t => t.ClassId() == id, id.ToString("B")), true);
            DOProjectRootClass root = created as DOProjectRootClass;
            if (root == null)
                return created;
            DOProjectRootClass found = Database.Objects.Values.FirstOrDefault(o => string.Equals(o.Table, root.RootTable, StringComparison.OrdinalIgnoreCase));
            if (found == null)
                throw Database.Error(Database.E_NOTFOUND, "The database holds no object of table '" + root.RootTable + "'.");
            return found;
        }

        public IPDSERVERLib.EPLockInfo LockObject(int clientId, string objectId, string objectType, int lockMode)
        {
            Database.Client(clientId);
            DOProjectRootClass o = Database.Find(objectId);
            if (o == null)
                throw Database.Error(Database.E_NOTFOUND, "Object '" + objectId + "' not found.");
            EPLockInfo l = o.LockObjectEx((EPIPDCLIENTLib.EPLockMode)lockMode);
            return new IPDSERVERLib.EPLockInfo { lClientId = l.lClientId, lLockMode = l.lLockMode, lNumOfLocks = Database.LocksOf(objectId).Count,
                bstrObjectId = objectId, bstrComputerName = l.bstrComputerName, bstrLockDate = l.bstrLockDate, bstrUserName = l.bstrUserName };
        }

        public void UnlockObject(int clientId, string objectId, string objectType, int unlockNow, int lockMode)
        {
            Database.Client(clientId);
            DOProjectRootClass o = Database.Find(objectId);
            if (o == null)
                throw Database.Error(Database.E_NOTFOUND, "Object '" + objectId + "' not found.");
            o.UnlockObject((EPIPDCLIENTLib.EPLockMode)lockMode, unlockNow);
        }

        /// <summary>The mode of the lock the client holds on the object, 0 if none.</summary>
        public int GetLockState(string objectId, string objectType, int clientId)
        {
            DOProjectRootClass o = Database.Find(objectId);
            LockEntry e = o == null ? null : Database.LocksOf(o.Id).FirstOrDefault(l => l.ClientId == clientId);
            return e == null ? 0 : e.Mode;
        }
    }
}

namespace IPDSERVERLib
{
    public struct EPLockInfo
    {
        public int lClientId;
        public int lLockMode;
        public int lNumOfLocks;
        public int lProcessID;
        public string bstrObjectId;
        public string bstrComputerName;
        public string bstrLockDate;
        public string bstrUserName;
    }

    public struct tagComObjectParam
    {
        public string bstrParamName;
        public object varValue;
    }

    public interface IEPIPDServer
    {
        object GetComObjectSlow(int clientId, ref Guid clsid, uint flags, ref tagComObjectParam param);
        void Unregister(int clientId);
        EPPOOLINGSERVERLib.IEPClientRegistrationInfo Register(EPPOOLINGSERVERLib.tagEPClientInfo info);
        Guid GetServerClassId(string progId);
    }

    public interface IEPIPDServerLockMng
    {
        EPLockInfo LockObject(int clientId, string objectId, string objectType, int lockMode);
        void UnlockObject(int clientId, string objectId, string objectType, int unlockNow, int lockMode);
        int GetLockState(string objectId, string objectType, int clientId);
    }
}
