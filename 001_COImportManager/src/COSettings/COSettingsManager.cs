using Microsoft.Win32;
 
namespace COSettings
{
    /// <summary>
    /// COSettings manager.
    /// </summary>
    public sealed class COSettingsManager
    {
        /// <summary>
        /// Unlike the options below, this one defaults to false.
        /// </summary>
        private bool m_setting = false;
        /// <summary>
        /// Instance.
        /// </summary>
        public static COSettingsManager Instance
        {
            get
            {
                return SettingsManagerInstance.m_instance;
            }
        }
        /// <summary>
        /// Holding the instance in a nested class delays building it, and so the registry read,
        /// until Instance is first used; the CLR runs that type initialization once, even when
        /// several threads call Instance together.
        /// </summary>
        private class SettingsManagerInstance
        {
            /// <summary>
            /// The empty static constructor keeps the CLR from running the field initializer early,
            /// before Instance is first used.
            /// </summary>
            static SettingsManagerInstance()
            {
            }

            /// <summary>
            /// m_instance.
            /// </summary>
            internal static readonly COSettingsManager m_instance = new COSettingsManager();
        }
        // Default settings
        private bool m_preloadCOs = true;
        private bool m_preloadPIs = true;
        private bool m_commit = true;
        private bool m_callServerMethods = true;
        private string m_userName = "";
        private string m_password = "";

        /// <summary>
        /// COSettings settings.
        /// </summary>
        private COSettingsManager()
        {
            // Values are read once per process from the current user's hive, so later registry
            // edits are not seen until restart.
            const string registryPath = @"HKEY_CURRENT_USER\Software\SELVETO\ergoplan\PPRLoader\";
            
            // Get user name and password
            m_userName = (string)Registry.GetValue(registryPath, "username", "");
            // GetValue returns "" when the value is missing but null when the key itself is
            // missing; a non-string value such as a DWORD makes the cast throw.
            m_password = (string)Registry.GetValue(registryPath, "password", "");
        }

        /// <summary>
        /// Setting.
        /// </summary>
        public bool Setting
        {
            set { this.m_setting = value; }
            get { return m_setting; }
        }

        /// <summary>
        /// PreloadChangeOrders of all change orders.
        /// </summary>
        public bool PreloadChangeOrders
        {
            set { this.m_preloadCOs = value; }
            get { return m_preloadCOs; }
        }

        /// <summary>
        /// PreloadPartInstances of all part instances.
        /// </summary>
        public bool PreloadPartInstances
        {
            set { this.m_preloadPIs = value; }
            get { return m_preloadPIs; }
        }

        /// <summary>
        /// Call server methods.
        /// </summary>
        public bool CallServerMethods
        {
            set { this.m_callServerMethods = value; }
            get { return m_callServerMethods; }

            
        }

        /// <summary>
        /// Commit changes to the Ergoplan-PDM.
        /// </summary>
        public bool Commit
        {
            set { this.m_commit = value; }
            get { return m_commit; }
        }

        /// <summary>
        /// User name of the PTC session to use.
        /// </summary>
        public string UserName
        {
            get { return m_userName; }
            set { }
           
        }

        /// <summary>
        /// Password of the PTC session to use.
        /// </summary>
        public string Password
        {
            get { return m_password; }
            set { }
            
        }

        /// <summary>
        /// Returns the same registry-read value as UserName.
        /// </summary>
        public string GetUserName()
        {
            return UserName;
        }
        public string GetPassword()
        {
            return Password;
        }
    }
}
