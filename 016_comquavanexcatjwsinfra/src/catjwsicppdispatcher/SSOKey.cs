/*
 * Identifies a single sign-on entry by application, instance, user, password and session id, with
 * the token carried along as data. Equals and GetHashCode both ignore the token and treat a null
 * field as equal only to null. As a result, keys that differ only in token compare equal and share
 * a hash.
 */
namespace com.quavanex.catjwsinfra.catjwsicppdispatcher {
    using System;

    public class SSOKey {
        /// <summary>
        /// Fields are public and mutable. Since they feed GetHashCode, changing one after the key
        /// is stored in a hashed collection leaves the key under its old hash.
        /// </summary>
        public string _application = null;
        public string _instance = null;
        public string _user = null;
        public string _password = null;
        public string _ssoToken = null;
        public string _sessionId = null;

        /// <summary>
        /// Leaves _sessionId null, so this key equals only keys whose session id is also null.
        /// </summary>
        public SSOKey(string application, string instance, string user, string password, string ssoToken) {
            _application = application;
            _instance = instance;
            _user = user;
            _password = password;
            _ssoToken = ssoToken;
        }

        public SSOKey(string application, string instance, string user, string password, string ssoToken, string sessionId) {
            _application = application;
            _instance = instance;
            _user = user;
            _password = password;
            _ssoToken = ssoToken;
            _sessionId = sessionId;
        }

        public override bool Equals(System.Object obj) {
            if (obj is SSOKey) {
                SSOKey key = (SSOKey)obj;
                // Example: keys ("app","i","u","p","t1") and ("app","i","u","p","t2") from the
                // five-argument constructor are equal, because the token is not compared.
                if (compareString(_application, key._application) && compareString(_instance, key._instance) && compareString(_user, key._user) && compareString(_password, key._password) && compareString(_sessionId, key._sessionId))
                    return true;
                else
                    return false;
            }

            return false;
        }

        public override int GetHashCode() {
            int applicationHash, instanceHash, userHash, passwordHash, sessionIdHash;

            applicationHash = (_application == null ? 0 : _application.GetHashCode());
            instanceHash = (_instance == null ? 0 : _instance.GetHashCode());
            userHash = (_user == null ? 0 : _user.GetHashCode());
            passwordHash = (_password == null ? 0 : _password.GetHashCode());
            sessionIdHash = (_sessionId == null ? 0 : _sessionId.GetHashCode());

            // Null fields hash to 0 and the others are combined by XOR over the same five fields
            // Equals checks, so equal keys always give equal hashes.
            return (applicationHash ^ instanceHash ^ userHash ^ passwordHash ^ sessionIdHash);
        }

        private bool compareString(string s1, string s2) {
            if (s1 == null) {
                return (s2 == null);
            }

            // Ordinal, case-sensitive comparison; a null s2 with a non-null s1 gives false.
            return s1.Equals(s2);
        }

        // getters

        public virtual string getUser() {
            return _user;
        }

        public virtual string getPassword() {
            return (_password);
        }

        public virtual string getApplication() {
            return (_application);
        }

        public virtual string getInstance() {
            return (_instance);
        }

        public virtual string getSSOToken() {
            return _ssoToken;
        }

        public virtual string getSessionId() {
            return (_sessionId);
        }

        // utility

        public override string ToString() {
            // Lists all six fields in constructor order, password and token included.
            java.lang.StringBuffer str = new java.lang.StringBuffer();
            str.append("SSOKey(");
            str.append(_application);
            str.append(", ");
            str.append(_instance);
            str.append(", ");
            str.append(_user);
            str.append(", ");
            str.append(_password);
            str.append(", ");
            str.append(_ssoToken);
            str.append(", ");
            str.append(_sessionId);
            str.append(")");

            return (str.ToString());
        }
    }
}
