// Stand-in for the client coclass of EPIPDCLIENTLib (EPIPDClientClass): login checked against the users of the
// PLM database, client ids, module authentication, server objects created by ProgId, session data manager,
// configuration factory, commit and disconnect.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using ERGOPLANDOIMPLLib;

namespace EPIPDCLIENTLib
{
    public class EPIPDClientClass : EPIPDClient
    {
        internal const int REGDB_E_CLASSNOTREG = unchecked((int)0x80040154);

        string user;
        string password;
        string signature;
        readonly List<int> clients = new List<int>();

        public void SetLoginInfo(string user, string password)
        {
            this.user = user;
            this.password = password;
        }

        public void GetUserInfo(out string user, out string password)
        {
            user = this.user;
            password = this.password;
        }

        /// <summary>1 when the database asks client modules for a signature before they get a client id.</summary>
        public int IsClientModuleAuthenticationEnabled()
        {
            Database.EnsureLoaded();
            return Database.ModuleAuthentication ? 1 : 0;
        }

        public void SetClientModuleAuthenticationId(string signature)
        {
            this.signature = signature;
        }

        public void SetCommunicationMode(int mode)
        {
        }

        public void SetLanguageID(int languageId)
        {
        }

        public int GetNewClientId()
        {
            return GetNewClientIdEx(null);
        }

        /// <summary>Logs in: the user must be an object of table singleuser whose password attribute matches.</summary>
        public int GetNewClientIdEx(string module)
        {
            Database.EnsureLoaded();
            DOProjectRootClass u = Database.FindUser(user);
            if (u == null || (u.GetString("password") ?? "") != (password ?? ""))
                throw Database.Error(Database.E_LOGIN, "Login failed for user '" + user + "'.");
            if (Database.ModuleAuthentication && signature != Database.ExpectedSignature())
                throw Database.Error(Database.E_LOGIN, "Client module is not authenticated.");
            var c = new ClientSession { Id = Database.NextClientId++, User = u.GetString("name"), Module = module };
            Database.Clients[c.Id] = c;
            Database.ActiveClient = c;
            clients.Add(c.Id);
            return c.Id;
        }

        /// <summary>Creates the server class registered under the ProgId; a data object class gives the
        /// database's root object of its table.</summary>
        public object GetServerCOMObjectSlowByProgId(int clientId, string progId)
        {
            Database.Client(clientId);
            Type type = typeof(Database).Assembly.GetTypes().FirstOrDefault(t => t.GetCustomAttributes(typeof(ProgIdAttribute), false)
                .Cast<ProgIdAttribute>().Any(p => string.Equals(p.Value, progId, StringComparison.OrdinalIgnoreCase)));
            if (type == null)
                throw Database.Error(REGDB_E_CLASSNOTREG, "Class '" + progId + "' is not registered.");
            object created = Activator.CreateInstance(type, true);
            DOProjectRootClass root = created as DOProjectRootClass;
            if (root == null)
                return created;
            DOProjectRootClass found = Database.Objects.Values.FirstOrDefault(o => string.Equals(o.Table, root.RootTable, StringComparison.OrdinalIgnoreCase));
            if (found == null)
                throw Database.Error(Database.E_NOTFOUND, "The database holds no object of table '" + root.RootTable + "'.");
            return found;
        }

        public IEP_SessionDataMng GetSessionDataMng()
        {
            Database.EnsureLoaded();
            return new SessionDataMng();
        }

        public EPConfigFactory GetConfigFactoryCache()
        {
            Database.EnsureLoaded();
            return new ConfigFactory();
        }

        /// <summary>Marks the client's object cache invalid; this server keeps no client cache, objects are
        /// always read from the database.</summary>
        public void SetCSOCInvalid(int clientId)
        {
            Database.Client(clientId);
        }

        public void CommitAllTransactions()
        {
            Database.Save();
        }

        /// <summary>Ends the client: its locks are released.</summary>
        public void UnregisterClientId(int clientId)
        {
            Database.Client(clientId);
            Database.ReleaseLocks(clientId);
            Database.Clients.Remove(clientId);
            clients.Remove(clientId);
            if (Database.ActiveClient != null && Database.ActiveClient.Id == clientId)
                Database.ActiveClient = null;
        }

        public void Disconnect()
        {
            foreach (int id in clients.ToList())
                UnregisterClientId(id);
        }
    }
}
