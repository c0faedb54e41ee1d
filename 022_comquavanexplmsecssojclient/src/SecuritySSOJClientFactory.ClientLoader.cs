// The client loader of SecuritySSOJClientFactory: the client named in the SSO client properties file, and the
// loading of that file.
namespace com.quavanex.plmsecssojclient
{
    public partial class SecuritySSOJClientFactory
    {
        /// <summary>
        /// The client named by the property SecuritySSOJClientClassname, made once; null when the
        /// properties file or the property is missing.
        /// </summary>
        public static com.quavanex.plmsecssojclient.plmsecssojclientinterfaces.SecuritySSOIJClient getSSOClient()
        {
            lock (typeof(SecuritySSOJClientFactory))
            {
                string classname = (_client != null || ssoProp == null) ? null : ssoProp.getProperty(JCLIENT_CLASSNAME);
                if (classname != null)
                    _client = (com.quavanex.plmsecssojclient.plmsecssojclientinterfaces.SecuritySSOIJClient)java.lang.Class.forName(classname.Trim()).newInstance();
                return _client;
            }
        }

        /// <summary>The SSO client properties file, or null when there is none.</summary>
        private static java.util.Properties loadSSOClientProperties()
        {
            if (!System.IO.File.Exists(_ssoClientFileLocation))
                return null;
            java.util.Properties properties = new java.util.Properties();
            java.io.InputStream input = new java.io.FileInputStream(_ssoClientFileLocation);
            try { properties.load(input); } finally { input.close(); }
            return properties;
        }
    }
}
