/*
 * Holds a client's single sign-on state and uses it to answer the HTTP layer's challenges and
 * cookie passes. The constructor registers the instance with CATLogin and CATCookieFilterManager,
 * reads the client properties and picks the log content provider; dispose undoes both
 * registrations. login answers a Basic challenge with the held token, or else with the username
 * and password that authenticate stored. filterCookies takes the LtpaToken and JSESSIONID cookies
 * when they are received and appends them when cookies are sent. Credential edits from
 * setAllCredential stay in nested tables until commitCredentialChanges pushes them to the server
 * service, which getServer looks up on every call.
 */
using System;
using java.util;
using com.quavanex.plmsecssojclient.plmsecssojclientinterfaces;
using com.quavanex.plmsecssobase;
using com.quavanex.plmsecssoserver.plmsessosrvinterfaces;
using com.quavanex.catjsystem.catjsyhttp;
using com.quavanex.catjwsinfra;
using com.quavanex.catjsystem.catjsymonitor;
using com.quavanex.catjsystem;

namespace com.quavanex.plmsecssojclient
{
    /**
     * Client side component.
     */
    public partial class SecuritySSOJClientImpl : SecuritySSOIJClient, ISerializable, IDeserializable {
        public const string LOG_CONTENT_CLASSNAME="LogContentClassname";
        /// <summary>
        /// _ltpaToken holds either a credential value set by setAuthenticationCredential or a whole
        /// "LtpaToken=..." cookie taken by filterCookies; login and filterCookies treat "" as no
        /// token.
        /// </summary>
        private string _ltpaToken, _sessionID, _username, _password;
        /// <summary>
        /// Pending credentials, keyed by application type, then instance name, then credential
        /// name, down to the SSOCredential; setAllCredential fills it and commitCredentialChanges
        /// sends it without clearing it.
        /// </summary>
        private Hashtable _applicationTypeTable;
        /// <summary>
        /// Time in milliseconds of the last login call that was not refused; _loginFailureCounter
        /// counts the calls that came within 1500 ms of the one before.
        /// </summary>
        private long _lastTime;
        private int _loginFailureCounter;
        /// <summary>
        /// Maps an application type to the instance that setAllCredential was told is the default;
        /// in commitCredentialChanges this choice overrides the server's default.
        /// </summary>
        private Hashtable _default;
        private bool _changeIdentity;
        /// <summary>
        /// Text that serialize writes as the request body when sendLog posts it.
        /// </summary>
        private string _logToSend;
        private ISSOLogContentProvider _logContentProvider;
        private Properties _ssoprop;

        /// <summary>
        /// Results of commitCredentialChanges.
        /// </summary>
        public const int OK = 0;
        public const int KO = -1;

        private static CATIMonitor mon = CATMonitorMgr.Get("SecuritySSOJClient");
        /**
        * Constructs a client stub.
        */
        public SecuritySSOJClientImpl() {
            _ltpaToken = "";
            _sessionID = "";
            _username = "";
            _password = "";
            _applicationTypeTable = new Hashtable();
            _lastTime = 0;
            _loginFailureCounter = 0;
            _default = new Hashtable();
            _changeIdentity = false;
            _ssoprop=null;

            CATLogin.register(this);
            CATCookieFilterManager.register(this);
            java.lang.System.@out.println("SSOClient Login registered");
            // The properties must be read before getLogContentProvider runs, because it takes the
            // provider class name from them.
            _ssoprop = SecuritySSOJClientFactory.getSSOClientProperties();
            _logContentProvider = getLogContentProvider();
        }


        /**
        * Retrieve LTPAToken. (of the current authenticated user)
        * @return an SSOCredential containing the LTPAToken.
        */
        public virtual SSOCredential getAuthenticationCredential() {
            // Returns null both when no server service is found and when the call fails.
            SSOIServer ssoServer = getServer();
            if (ssoServer != null) {
                try {
                    return(ssoServer.getSSOToken());
                } catch(CATServiceException e) {
                    e.printStackTrace();
                    return (null);
                }
            }
            return(null);
        }

        /**
        * Retrieve username. (of the user authenticate)
        * @return a String containing the username.
        */
        public virtual string getAuthenticatedUsername() {
            // Gives "" on any failure, and isAuthenticationTokenValid relies on that.
            SSOIServer ssoServer = getServer();
            if (ssoServer != null) {
                try {
                    return(ssoServer.getAuthenticatedUsername());
                } catch(CATServiceException e) {
                    e.printStackTrace();
                    return "";
                }
            }

            return "";
        }

        /**
        * Retrieve credential corresponding of an application instance.
        *
        * @param iApplicationTypeName application type name.
        * @param iApplicationInstanceName application instance name.
        * (example: the value for Windows NT.)
        * @return array of SSOCredential.
        */
        public virtual SSOCredential[] getAllCredentialsForApplication(string iApplicationTypeName, string iApplicationInstanceName) {
            SSOIServer ssoServer = getServer();

            if (ssoServer != null) {
                try {
                    return(ssoServer.getUserCredentials(iApplicationTypeName, iApplicationInstanceName));
                } catch(CATServiceException e) { e.printStackTrace();
                    return(new SSOCredential[0]);
                }
            } else {
                java.lang.System.@out.println("The server proxy couldn't be retrieve");
                return (new SSOCredential[0]);
            }
        }


        /// <summary>
        /// A first credential named "SSO" is the authentication token: it becomes the token and the
        /// rest of the array is ignored. Otherwise credentials are filed by name, so a later
        /// credential with the same name replaces an earlier one.
        /// </summary>
        public virtual void setAllCredential(string iApplicationTypeName, string iApplicationInstanceName, SSOCredential[] iValues, bool isDefault) {
             if (iValues[0].getCredentialName().Equals("SSO")) {
                 setAuthenticationCredential(iValues[0]);
                 return;
             }
             // Only a true flag is recorded; false leaves any earlier default for the type in
             // place.
             if(isDefault)
                 _default.put(iApplicationTypeName, iApplicationInstanceName);
             Hashtable tableInstance= (Hashtable) _applicationTypeTable.get(iApplicationTypeName);
             if (tableInstance == null) {
                 tableInstance = new Hashtable();
                 _applicationTypeTable.put(iApplicationTypeName, tableInstance);
             }
             Hashtable table= (Hashtable) tableInstance.get(iApplicationInstanceName);
             if (table == null) {
                 table = new Hashtable();
                 tableInstance.put(iApplicationInstanceName, table);
             }
             for (int i=0; i<iValues.Length; i++)
                 table.put(iValues[i].getCredentialName(), iValues[i]);
        }

        public virtual int commitCredentialChanges() {
             SSOIServer ssoServer = getServer();
             if (ssoServer != null) {
                   try {
                       Enumeration applicationTypeKeys = _applicationTypeTable.keys();
                       while (applicationTypeKeys.hasMoreElements()) {
                             string appType = (string) applicationTypeKeys.nextElement();
                             Hashtable tableInstanceName = (Hashtable) _applicationTypeTable.get(appType);
                             Enumeration instanceNameKeys = tableInstanceName.keys();
                             while (instanceNameKeys.hasMoreElements()) {
                                 string instanceName = (string) instanceNameKeys.nextElement();
                                 Hashtable table = (Hashtable)tableInstanceName.get(instanceName);
                                 // The credentials of one instance are gathered into an array
                                 // sized by its table, in the order the table enumerates them.
                                 SSOCredential[] credToSet = new SSOCredential[table.size()];
                                 Enumeration credNameKeys = table.keys();
                                 int i = 0;
                                 while(credNameKeys.hasMoreElements()) {
                                     string credName = (string) credNameKeys.nextElement();
                                     credToSet[i]=(SSOCredential) table.get(credName);
                                     i++;
                                 }
                                 // The server's current default decides isDefault unless
                                 // setAllCredential recorded a default for this type. For example,
                                 // with "B" recorded, instance "B" is sent as default and "A" is
                                 // not, whatever the server says.
                                 bool isDefault= (this.getDefaultInstanceName(appType).Equals(instanceName));
                                 if (_default.get(appType) != null)
                                     isDefault = instanceName.Equals((string)_default.get(appType));
                                 ssoServer.setUserCredentials(appType, instanceName, credToSet, isDefault);
                             }
                       }
                   } catch(CATServiceException e) { e.printStackTrace();
                       // An exception stops the walk. Instances already sent stay sent, and the
                       // pending tables are kept.
                       return KO;
                   }
             } else {
                 java.lang.System.@out.println("The server proxy couldn't be retrieve");
                 return KO;
             }
             return OK;
        }

        /// <summary>
        /// The service is looked up by name on every call, and each caller treats a null result as
        /// no server.
        /// </summary>
        private SSOIServer getServer() {
            CATServiceManager csm = CATServiceManager.getInstance();
            return((SSOIServer) csm.findService("com:quavanex:plmsecssoserver:plmsecssosrvimpl:SSOServerImpl"));
        }


        public virtual void setAuthenticationCredential(SSOCredential iValue) {
            CATSession currentSession = CATSession.getCurrentSession();
            if (iValue != null && !iValue.Equals("")) {
                _ltpaToken = iValue.getCredentialValue();
                currentSession.setVolatileProperty("SSOToken",_ltpaToken);
            } else {
                _ltpaToken = "";
                currentSession.setVolatileProperty("SSOToken","");
            }
        }

        /// <summary>
        /// Returns the header lines that answer a challenge, or null to give none.
        /// </summary>
        public virtual string[] login(string input) {
            long time = java.lang.System.currentTimeMillis();
            // Calls within 1500 ms of the last accepted one count up. In a quick run the fifth
            // call makes the counter 4 and is refused. A refused call does not move _lastTime, so
            // the counter resets once 1500 ms have passed since the last accepted call.
            if ((time-_lastTime) <= (1500)) {
                _loginFailureCounter ++;
                if (_loginFailureCounter > 3) {
                    return null;
                }
            } else {
                _loginFailureCounter = 0;
            }
            _lastTime = time;
            if ( input.StartsWith("WWW-Authenticate: Basic", StringComparison.Ordinal) )
            {
                // A held token wins over the username and password.
                if (!_ltpaToken.Equals("")) {
                    string[] ret = new string[1];
                    ret[0]="Cookie:"+_ltpaToken;
                    return(ret);
                } else if(!_username.Equals("") && !_password.Equals("")) {
                    // For example, "user" and "pw" give "Authorization: Basic " followed by the
                    // Base64 of "user:pw".
                    string toencode = _username+":"+_password;
                    string b64 = com.quavanex.catjsystem.catjsyxmlparser.Util.base64(com.ms.vjsharp.lang.StringImpl.getBytes(toencode));
                    string header = "Authorization: Basic "+b64;
                    string[] ret = new string[1];
                    ret[0]=header;
                    return(ret);
                }
            }
            // Non-Basic challenges get no answer, and so do Basic ones when there is no token and
            // the username or password is empty.
            return(null);
        }


        public virtual string[] proxyLogin(string arg0) {
            return(null);
        }

        /// <summary>
        /// A null username or password is stored as "", so that login's Equals("") checks do not
        /// throw.
        /// </summary>
        public virtual void authenticate(string iUsername, string iPassword) {
            if(iUsername==null)
                _username="";
            else
                _username = iUsername;
            if(iPassword == null)
                _password="";
            else
                _password=iPassword;
            // Clearing the token makes login answer a Basic challenge with the new username and
            // password instead of an older token.
            _ltpaToken="";
            string realName = getAuthenticatedUsername();
            string log = "";
            // Success or failure depends on whether the server's name for the user equals the name
            // passed in; a failed lookup gives "" and so counts as failure for any non-empty name.
            if (realName.Equals(iUsername))
                log = _logContentProvider.onAuthenticationSuccess(realName);
            else
                log = _logContentProvider.onAuthenticationFailure(realName);
            sendLog(log);
        }

        public virtual void dispose() {
            CATLogin.unregister(this);
            CATCookieFilterManager.unregister(this);
        }
        /// <summary>
        /// The first element gives the direction, "Receive" or "Send", and the rest are cookie
        /// strings.
        /// </summary>
        public virtual string[] filterCookies(string[] iCookies) {
            if ( iCookies.Length > 0) {
                if (iCookies[0].Equals("Receive")) {
                    // Only the first capture is kept while a value is held. The returned array is
                    // just {"Receive"}, so the cookie is not passed on: {"Receive","LtpaToken=x"}
                    // stores "LtpaToken=x" and returns {"Receive"}.
                    if (iCookies[1].StartsWith("LtpaToken=", StringComparison.Ordinal)) {
                        if (_ltpaToken == null || _ltpaToken.Equals("")) {
                            _ltpaToken = iCookies[1];
                        }
                        string[] copy=new string[1];
                        copy[0]=iCookies[0];
                        iCookies = copy;
                    }
                    else if (iCookies[1].StartsWith("JSESSIONID=", StringComparison.Ordinal)) {
                        if (_sessionID == null || _sessionID.Equals("")) {
                            _sessionID = iCookies[1];
                        }
                        string[] copy=new string[1];
                        copy[0]=iCookies[0];
                        iCookies = copy;
                    }
                } else if (iCookies[0].Equals("Send")) {
                    // Held cookies go after the given ones, the token at index sz and the session
                    // at the last index. With both held, {"Send","a=1"} becomes
                    // {"Send","a=1",token,session}; with only a session it becomes
                    // {"Send","a=1",session}.
                    int sz = iCookies.Length;
                    int cpsz = iCookies.Length;
                    if (!_ltpaToken.Equals(""))
                        cpsz++;
                    if (!_sessionID.Equals(""))
                        cpsz++;
                    string[] copy = new string[cpsz];
                    for (int i=0; i<iCookies.Length; i++)
                        copy[i]=iCookies[i];
                    if (!_ltpaToken.Equals(""))
                        copy[sz]=_ltpaToken;
                    if (!_sessionID.Equals(""))
                        copy[cpsz-1]=_sessionID;
                    iCookies = copy;
                }
            }
            return(iCookies);
        }


        /// <summary>
        /// The servlet's response is not read.
        /// </summary>
        public virtual void deserialize(java.io.InputStream stream) {
        }

        public virtual bool isAuthenticationTokenValid()
        {
            string user = getAuthenticatedUsername();

            if ( user != null && !user.Equals("") )
            {
                return true;
            }

            return false;
        }

        public virtual bool isEnvSecured()
        {
            if(_ssoprop==null)
                return false;
            // A missing property counts as "no", and the match ignores case, so "YES" also turns
            // the setting on.
            string s=_ssoprop.getProperty("SSOSecuredEnvironment","no");
            if(string.Equals(s, "yes", StringComparison.OrdinalIgnoreCase))
                return true;
            return false;
        }

        public virtual bool isSSOActivated()
        {
            if(_ssoprop==null)
                return false;
            // Same rule as isEnvSecured, applied to SSOActivated.
            string s=_ssoprop.getProperty("SSOActivated","no");
            if(string.Equals(s, "yes", StringComparison.OrdinalIgnoreCase))
                return true;
            return false;
        }
    }
}
