// The members of SecuritySSOJClientImpl that its callers in SecuritySSOJClientImpl.cs use (getLogContentProvider,
// sendLog, getDefaultInstanceName), and those of the interfaces it implements (022 SecuritySSOIJClient,
// catjsyhttp.ISerializable).
using com.quavanex.plmsecssobase;
using com.quavanex.plmsecssoserver.plmsessosrvinterfaces;
using com.quavanex.catjwsinfra;

namespace com.quavanex.plmsecssojclient
{
    public partial class SecuritySSOJClientImpl
    {
        public virtual string[] getRegisteredInstancesForApplication(string iApplicationName) {
            SSOIServer ssoServer = getServer();
            if (ssoServer != null) {
                try {
                    return ssoServer.getUserApplicationInstances(iApplicationName);
                } catch(CATServiceException e) { e.printStackTrace(); }
            }
            return new string[0];
        }

        public virtual string[] getAuthorizedApplications() {
            SSOIServer ssoServer = getServer();
            if (ssoServer != null) {
                try {
                    return ssoServer.getAuthorizedApplications();
                } catch(CATServiceException e) { e.printStackTrace(); }
            }
            return new string[0];
        }

        public virtual bool isAuthorized(string iSystemName) {
            SSOIServer ssoServer = getServer();
            if (ssoServer != null) {
                try {
                    return ssoServer.isSSOUserAuthorized(iSystemName);
                } catch(CATServiceException e) { e.printStackTrace(); }
            }
            return false;
        }

        /// <summary>The default instance of the application type for the user, "" when there is none.</summary>
        public virtual string getDefaultInstanceName(string iApplicationTypeName) {
            SSOIServer ssoServer = getServer();
            string name = null;
            if (ssoServer != null) {
                try {
                    name = ssoServer.getDefaultInstanceName(iApplicationTypeName);
                } catch(CATServiceException e) { e.printStackTrace(); }
            }
            return name == null ? "" : name;
        }

        /// <summary>The provider named by the property LogContentClassname, else SecuritySSOClientLogProvider.</summary>
        private ISSOLogContentProvider getLogContentProvider() {
            string classname = (_ssoprop == null) ? null : _ssoprop.getProperty(LOG_CONTENT_CLASSNAME);
            if (classname != null) {
                try {
                    return (ISSOLogContentProvider) java.lang.Class.forName(classname.Trim()).newInstance();
                } catch(System.Exception e) {
                    if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
                        mon.traceText("SSO log content provider " + classname + " not loaded: " + e.Message);
                }
            }
            return new SecuritySSOClientLogProvider();
        }

        /// <summary>
        /// Posts the log text to the SSO log servlet of the session's server (serialize writes it);
        /// a failure is traced only, so that authentication goes on.
        /// </summary>
        private void sendLog(string iLog) {
            _logToSend = iLog;
            try {
                new com.quavanex.catjsystem.catjsyhttp.HttpConnection().transport(CATWSDLServlet.getRootUri() + "SSOLogServlet", null, this, this);
            } catch(System.Exception e) {
                if (mon.isTracing(com.quavanex.catjsystem.catjsymonitor.CATIMonitor_Fields.M_kGeneralTrace))
                    mon.traceText("SSO log not sent: " + e.Message);
            }
        }

        public virtual void serialize(java.io.OutputStream stream) {
            if (_logToSend != null)
                stream.write(com.ms.vjsharp.lang.StringImpl.getBytes(_logToSend, "UTF-8"));
        }
    }
}
