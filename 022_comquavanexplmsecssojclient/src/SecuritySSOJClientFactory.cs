using com.quavanex.catjsystem;
using System.IO;
using com.quavanex.plmsecssojclient.plmsecssojclientinterfaces;

namespace com.quavanex.plmsecssojclient
{
    public partial class SecuritySSOJClientFactory
    {
        /// <summary>
        /// Public and mutable, so any caller can replace the active client for the whole process.
        /// </summary>
        public static SecuritySSOIJClient _client = null;

        // File where the SSO client information are stored.
        private static readonly string _ssoClientFileLocation = Path.Combine(BindingsOS.getSystemDir(), "java" + BindingsOS.getSystemFileSeparator() + "lib" + BindingsOS.getSystemFileSeparator() + "sSOJavaClient.properties");
        /// <summary>
        /// Read once from the properties file; null when there is none.
        /// </summary>
        private static java.util.Properties ssoProp = loadSSOClientProperties();

        /// <summary>
        /// Property key whose value names the client class to use.
        /// </summary>
        public const string JCLIENT_CLASSNAME = "SecuritySSOJClientClassname";


        public static java.util.Properties getSSOClientProperties() { return ssoProp; }
    }
}
