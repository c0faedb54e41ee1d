using com.quavanex.plmsecssobase;

namespace com.quavanex.plmsecssojclient.plmsecssojclientinterfaces
{
    /**
     * Interface that must be implemented by all adhoc Java SSO Clients (used for direct
     * SSO multi-plaforms authentication)
     * As a consequence, a SecurityJClientFactory instance will return a 
     * SecuritySSOIJClient.<BR>
     * Il ne faut pas implementer cette interface mais heriter de
     * <code>plmsecssojclient.SecuritySSOImplIJClient</code>
     **/

    public interface SecuritySSOIJClient : com.quavanex.catjsystem.CATILogin, com.quavanex.catjsystem.CATICookieFilter {
        //--------------------------------------------------------------------------
        // API SETS
        //--------------------------------------------------------------------------
        // resultat AUTORISE seul cas IPConnect Server
        // resultat NON EVALUE cas IPConnect Client
        string[] getRegisteredInstancesForApplication(string iApplicationName);
        /// <summary>
        /// Returns the credentials held for one instance of an application type.
        /// </summary>
        SSOCredential[] getAllCredentialsForApplication(string iApplicationTypeName, string iApplicationInstanceName);
        /// <summary>
        /// Writes a full credential set for an instance; isDefault marks it as the default set.
        /// </summary>
        void setAllCredential(string iApplicationTypeName, string iApplicationInstanceName, SSOCredential[] iValues, bool isDefault);
        /// <summary>
        /// Applies changes made through setAllCredential; the int reports the outcome.
        /// </summary>
        int commitCredentialChanges();
        string[] getAuthorizedApplications();
        /// <summary>
        /// Checks whether the authenticated user may use the named system.
        /// </summary>
        bool isAuthorized(string iSystemName);

        void authenticate(string iUser, string iPassword);

        /// <summary>
        /// Tells whether the token obtained by authenticate can still be used.
        /// </summary>
        bool isAuthenticationTokenValid();
        SSOCredential getAuthenticationCredential();

        // In the case where a user with secured account in a NON SSO Environement
        // decide to go in a SSO environment he may have to set his credentials.
        void setAuthenticationCredential(SSOCredential iValue);
        string getAuthenticatedUsername();
        bool isSSOActivated();
        // resultat AUTORISE seul cas IPConnect Server
        // resultat NON EVALUE cas IPConnect Client
        bool isEnvSecured();

        /// <summary>
        /// Releases the client; it should not be called on afterwards.
        /// </summary>
        void dispose();


    }
}
