namespace com.quavanex.plmsecssobase {
    /// <remarks>
    /// ISSOLogContentProvider is an interface that should be implemented by the user
    /// class that provides content for generating log. 
    /// </remarks>
    [com.ms.vjsharp.cor.JavaInterface()]
    public interface ISSOLogContentProvider {
        /// <summary>
        /// Returns the log text for a user whose login succeeded; the user name is passed as given.
        /// </summary>
        string onAuthenticationSuccess(string iSSOUser);
        
        /// <summary>
        /// Returns the log text for a user whose login failed.
        /// </summary>
        string onAuthenticationFailure(string iSSOUser);
    }
}
