/*
 * Exercises the single sign-on client and server in a server session of user alice whose install
 * path starts with a new temp folder, where credentials end up in
 * resources/credentials/SSOServer.credentials. The client test stores credentials, commits, reads
 * them back and authenticates; the server tests export stored credentials and import them again
 * after removing them.
 */
using com.quavanex.catjsystem;
using com.quavanex.plmsecssobase;
using com.quavanex.plmsecssojclient;
using com.quavanex.plmsecssoserver.plmsecssosrvimpl;
using Xunit;

namespace PLMSecSSOSrvImpl.Tests
{
    public class SSOClientTests
    {
        /// <summary>
        /// Builds a credential with only its name and value set.
        /// </summary>
        private static SSOCredential Credential(string name, string value)
        {
            SSOCredential c = new SSOCredential();
            c.setCredentialName(name);
            c.setCredentialValue(value);
            return c;
        }

        /// <summary>A server session of user alice, as a servlet request makes it: credentials under a new folder,
        /// the service descriptors beside the program.</summary>
        private static string Session()
        {
            string dir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName());
            var po = new com.quavanex.catjsystem.catjsypo.CATPO();
            CATSession session = new CATSession(po.getUserFromID("alice"), "en", null, po);
            // Two folders joined by the Java path separator: the new folder first, which receives
            // the credential file, then the program folder holding the service descriptors.
            session.getEnv().setValue("CATInstallPath", dir + java.io.File.pathSeparator + System.AppDomain.CurrentDomain.BaseDirectory);
            session.setProperty("HTTP.Server", "http://localhost:8080");
            session.setProperty("HTTP.ContextPath", "/jws");
            // The session is made current, so each test calling Session works on its own new
            // folder.
            CATSession.setCurrentSession(session);
            return dir;
        }

        [Fact]
        public void ClientStoresReadsAndAuthenticatesThroughTheServer()
        {
            string dir = Session();
            SecuritySSOJClientImpl client = new SecuritySSOJClientImpl();
            client.setAllCredential("PDM", "site1", new[] { Credential("login", "al"), Credential("password", "secret") }, true);
            // Setting and committing are separate steps; the commit must return OK before the read
            // below can find the values.
            Assert.Equal(SecuritySSOJClientImpl.OK, client.commitCredentialChanges());

            SSOCredential[] read = client.getAllCredentialsForApplication("PDM", "site1");
            Assert.Equal("secret", System.Array.Find(read, c => c.getCredentialName() == "password").getCredentialValue());
            client.authenticate("alice", "pw");
            Assert.True(client.isAuthenticationTokenValid());
            // After storing credentials only for PDM, PDM is expected as the sole authorized
            // application.
            Assert.Equal(new[] { "PDM" }, client.getAuthorizedApplications());
            Assert.Contains("secret", System.IO.File.ReadAllText(System.IO.Path.Combine(dir, "resources", "credentials", "SSOServer.credentials")));
            client.dispose();
        }

        [Fact]
        public void ExportListsTheUsersStoredCredentials()
        {
            Session();
            SSOServerImpl server = new SSOServerImpl();
            server.setUserCredentials("PDM", "site1", new[] { Credential("login", "al") }, true);
            string export = server.exportUserCredentials(new[] { "alice" });
            Assert.Contains("PDM", export);
            Assert.Contains("site1", export);
        }

        [Fact]
        public void ExportedPasswordWithXmlCharactersImportsUnchanged()
        {
            Session();
            SSOServerImpl server = new SSOServerImpl();
            server.setUserCredentials("PDM", "site1", new[] { Credential("password", "p&ss<w>\"rd'") }, true);
            string export = server.exportUserCredentials(new[] { "alice" });
            // Removing the credentials before the import makes the read below depend on the export
            // alone; the value mixes &, <, > and both quote kinds to cover XML escaping.
            server.unsetUserCredentials("alice", "PDM", "site1");
            server.importCredentials(export);
            Assert.Equal("p&ss<w>\"rd'", server.getUserCredentials("PDM", "site1")[0].getCredentialValue());
        }
    }
}
