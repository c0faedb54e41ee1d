/*
 * Writes credentials of two users through an SSORepository under a new install path and reads them
 * back through a second repository, checking the file on disk, the default instance, instance
 * lists and authorisation.
 */
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
using com.quavanex.plmsecssobase;
using com.quavanex.plmsecssoserver.plmsecssosrvimpl;
using Xunit;

namespace PLMSecSSOSrvImpl.Tests
{
    public class SSORepositoryTests
    {
        private static SSOCredential Credential(string name, string value)
        {
            SSOCredential c = new SSOCredential();
            c.setCredentialName(name);
            c.setCredentialValue(value);
            return c;
        }

        [Fact]
        public void StoredCredentialsAndDefaultInstanceAreReadBack()
        {
            string dir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName());
            CATEnvironment env = new CATEnvironment(null);
            env.setValue("CATInstallPath", dir);
            CATSession.setCurrentSession(new CATSession(env));

            // alice's site1 becomes her default instance, so the read below with a null instance
            // name returns her site1 credentials.
            SSORepository repository = new SSORepository();
            repository.setUserCredentials("alice", "PDM", "site1", new[] { Credential("login", "al"), Credential("password", "secret") });
            repository.setUserCredentials("bob", "PDM", "site2", new[] { Credential("login", "bo") });
            repository.setDefaultInstanceName("alice", "PDM", "site1");

            Assert.True(System.IO.File.Exists(System.IO.Path.Combine(dir, "resources", "credentials", "SSOServer.credentials")));
            // A new repository has to read from the file rather than from the first one's memory;
            // each credential carries its instance as application id.
            SSOCredential[] read = new SSORepository().getUserCredentials("alice", "PDM", null);
            Assert.Equal(2, read.Length);
            SSOCredential login = System.Array.Find(read, c => c.getCredentialName() == "login");
            Assert.Equal("al", login.getCredentialValue());
            Assert.Equal("site1", login.getCredentialApplicationID());
            Assert.Equal(new[] { "site2" }, repository.getUserApplicationInstances("bob", "PDM"));
            // isAuthorised gives 0 for PDM, where bob has credentials, and 1 for CAD, where he has
            // none.
            Assert.Equal(0, repository.isAuthorised("bob", "PDM"));
            Assert.Equal(1, repository.isAuthorised("bob", "CAD"));
        }
    }
}
