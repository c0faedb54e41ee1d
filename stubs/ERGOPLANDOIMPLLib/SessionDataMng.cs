// Stand-in for the session data manager of the PLM database server (EPIPDCLIENTLib.IEP_SessionDataMng,
// ERGOPLANDOIMPLLib.IEP_SessionDataIOEx): string values stored by key and value name, globally or per object,
// kept in the database file (written with the next commit). The callers name the data types by many aliases, so an
// entry is found by object, key and value name; the type is kept with it.
using System;
using System.Globalization;
using System.Linq;
using ERGOPLANDOIMPLLib;

namespace EPIPDCLIENTLib
{
    [System.Runtime.InteropServices.ProgId("ErgoplanDOImpl.EPSessionDataMng")]
    internal class SessionDataMng : IEP_SessionDataMng, IEP_SessionDataIOEx
    {
        static SessionEntry Find(string objectId, string key, string name, int type)
        {
            return Database.Session.FirstOrDefault(e => e.ObjectId == objectId
                && string.Equals(e.Key, key, StringComparison.OrdinalIgnoreCase) && string.Equals(e.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        static string IdOf(IEP_BaseDataObject obj)
        {
            if (obj == null)
                throw Database.Error(Database.E_FAIL, "No object given for the session data.");
            return obj.GetId();
        }

        static void Write(string objectId, string key, string name, object value, int type)
        {
            SessionEntry e = Find(objectId, key, name, type);
            if (e == null)
                Database.Session.Add(e = new SessionEntry { ObjectId = objectId, Key = key ?? "", Name = name ?? "" });
            e.Type = type;
            e.Value = Convert.ToString(value is Enum ? Convert.ToInt32(value) : value, CultureInfo.InvariantCulture) ?? "";
        }

        public object GetDataVB(string key, string valueName, SESSIONDATATYPE type)
        {
            SessionEntry e = Find("", key, valueName, (int)type);
            return e == null ? null : e.Value;
        }

        /// <summary>The stored value, as a Boolean when asked for SDT_bool; null when there is none.</summary>
        public void GetData(string key, string valueName, ushort type, out object value, SESSIONDATATYPE mode)
        {
            SessionEntry e = Find("", key, valueName, (int)mode);
            value = null;
            if (e != null)
                value = type == (ushort)SESSIONDATATYPE.SDT_bool ? (object)(e.Value == "1" || e.Value.Equals("true", StringComparison.OrdinalIgnoreCase)) : e.Value;
        }

        public object GetObjectDataVB(IEP_BaseDataObject obj, string key, string valueName, SESSIONDATATYPE type)
        {
            SessionEntry e = Find(IdOf(obj), key, valueName, (int)type);
            return e == null ? null : e.Value;
        }

        public void WriteObjectData(IEP_BaseDataObject obj, string key, string valueName, object value, SESSIONDATATYPE type)
        {
            Write(IdOf(obj), key, valueName, value, (int)type);
        }

        public void DeleteObjectKey(IEP_BaseDataObject obj, string key, SESSIONDATATYPE type)
        {
            string id = IdOf(obj);
            Database.Session.RemoveAll(e => e.ObjectId == id && string.Equals(e.Key, key, StringComparison.OrdinalIgnoreCase));
        }

        public void WriteData(string key, string valueName, string value)
        {
            Write("", key, valueName, value, 0);
        }

        public string ReadData(string key, string valueName)
        {
            if (!string.IsNullOrEmpty(valueName))
            {
                SessionEntry e = Find("", key, valueName, 0);
                return e == null ? null : e.Value;
            }
            return string.Join(",", Database.Session.Where(e => e.ObjectId == "" && string.Equals(e.Key, key, StringComparison.OrdinalIgnoreCase)).Select(e => e.Value));
        }
    }
}
