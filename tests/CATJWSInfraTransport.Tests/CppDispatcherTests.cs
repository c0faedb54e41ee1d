/*
 * Tests the C++ dispatcher pieces against local sockets that play the host or a server manager.
 * The length-prefixed environment string is parsed, and a listener connected to the host is shut
 * down. The simulated server manager restarts on one port, the pool configuration picks a host and
 * user by application, and a server manager reply split in two is read whole.
 */
using com.quavanex.catjwsinfra.catjwsicppdispatcher;
using Xunit;

namespace CATJWSInfraTransport.Tests
{
    /// <summary>The dispatcher between the services and a C++ host: the host's environment, its listener and the server manager simulator.</summary>
    [Collection("Current environment")]
    public class CppDispatcherTests
    {
        [Fact]
        public void EmptyEnvironmentValueKeepsTheFollowingPairs()
        {
            // Each item is a length, a semicolon and that many characters, with names and values
            // alternating: 4;PATH, then 0; for an empty value, then 3;abc and 2;xy, so PATH maps
            // to "" and abc to xy.
            java.util.Hashtable variables = Environment.convertToMap("4;PATH0;3;abc2;xy");
            Assert.Equal("", variables.get("PATH"));
            Assert.Equal("xy", variables.get("abc"));
        }

        [Fact]
        public void ShutdownEndsAListenerThatTheHostParked()
        {
            System.Net.Sockets.TcpListener host = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            host.Start();
            // The listener connects out to the test's socket, which takes the host's role.
            ServerListener.bind("127.0.0.1", ((System.Net.IPEndPoint)host.LocalEndpoint).Port, null);
            using (System.Net.Sockets.TcpClient connection = host.AcceptTcpClient())
            {
                connection.GetStream().WriteByte((byte)'Q');
                // The host writes one byte and keeps the connection open; shutdown runs on a task
                // and must return within 10 seconds, so the test fails instead of hanging.
                Assert.True(System.Threading.Tasks.Task.Run(() => ServerListener.shutdown()).Wait(10000));
            }
            host.Stop();
        }

        [Fact]
        public void SimulatorStartsAgainOnTheSamePort()
        {
            System.Net.Sockets.TcpListener probe = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            probe.Start();
            int port = ((System.Net.IPEndPoint)probe.LocalEndpoint).Port;
            // The port is found free and released so the launcher can take it.
            probe.Stop();
            // The system property switches the launcher to its simulated server; the finally block
            // removes it so other tests run without it.
            java.lang.System.getProperties().put("CATJWS_SIMULATION_SERVER", "true");
            try
            {
                ServerManagerLauncher launcher = new ServerManagerLauncher();
                launcher.start(port);
                launcher.stop();
                // Starting a second time on the same port passes only if stopping released it.
                launcher.start(port);
                launcher.stop();
            }
            finally
            {
                java.lang.System.getProperties().remove("CATJWS_SIMULATION_SERVER");
            }
        }

        [Fact]
        public void ConfiguredPoolSignsInAtTheHostOfTheKeysApplicationWithItsUser()
        {
            System.Net.Sockets.TcpListener[] managers = new System.Net.Sockets.TcpListener[2];
            string[] requests = new string[2];
            System.Text.StringBuilder pool = new System.Text.StringBuilder("<ServerPool poolSize=\"1\">");
            for (int i = 0; i < 2; i++)
            {
                // n is copied so each continuation keeps its own index rather than the loop's last
                // value.
                int n = i;
                managers[n] = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
                managers[n].Start();
                // Each fake manager takes one connection, keeps the request line, skips headers up
                // to the blank line and answers 200 with a 27-byte body: <HTML> 6 + clientId= 9 +
                // 00042 5 + </HTML> 7.
                managers[n].AcceptTcpClientAsync().ContinueWith(t =>
                {
                    using (System.Net.Sockets.TcpClient client = t.Result)
                    {
                        System.IO.StreamReader request = new System.IO.StreamReader(client.GetStream());
                        requests[n] = request.ReadLine();
                        while (request.ReadLine().Length > 0) { }
                        byte[] reply = System.Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK\r\nContent-Length: 27\r\n\r\n<HTML>clientId=00042</HTML>");
                        client.GetStream().Write(reply, 0, reply.Length);
                    }
                });
                string app = n == 0 ? "AppA" : "AppB";
                // AppA's entry points at the first manager with userAppA and pwdAppA, and AppB's
                // entry at the second.
                pool.Append("<host name=\"127.0.0.1\" port=\"" + ((System.Net.IPEndPoint)managers[n].LocalEndpoint).Port + "\" application=\"" + app
                    + "\" instance=\"i1\" shell=\"" + app + "Server\" user=\"user" + app + "\" password=\"pwd" + app + "\"/>");
            }
            string dir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName());
            System.IO.Directory.CreateDirectory(System.IO.Path.Combine(dir, "resources", "server"));
            System.IO.File.WriteAllText(System.IO.Path.Combine(dir, "resources", "server", "ServerPool.xml"), pool.Append("</ServerPool>").ToString());
            // The environment naming the temporary install path is current only while getInstance
            // runs, and the previous one comes back even if that call throws.
            com.quavanex.catjsystem.catjsyenv.CATEnvironment previous = com.quavanex.catjwsinfra.CATServiceUtilities.getInstance().getCurrentEnvironment();
            com.quavanex.catjsystem.catjsyenv.CATEnvironment env = new com.quavanex.catjsystem.catjsyenv.CATEnvironment(null);
            env.setValue("CATInstallPath", dir);
            com.quavanex.catjwsinfra.CATServiceUtilities.getInstance().setCurrentEnvironment(env);
            RemoteConnectionManager manager;
            try
            {
                manager = RemoteConnectionManager.getInstance();
            }
            finally
            {
                com.quavanex.catjwsinfra.CATServiceUtilities.getInstance().setCurrentEnvironment(previous);
            }

            // The key names application AppA but carries AppB's user and password; the test
            // expects AppA's host and the user and password configured for AppA in the pool.
            RemoteConnection connection = (RemoteConnection)new RemoteConnectionManager.Factory(manager).createRemoteConnection(new SSOKey("AppA", "", "userAppB", "pwdAppB", null, null));
            Assert.Equal(((System.Net.IPEndPoint)managers[0].LocalEndpoint).Port, connection.getMappedHost().getHostPort());
            // The request line is stored before the reply is written, so it is set by the time the
            // reply has been read.
            Assert.StartsWith("GET /Authenticate?user=userAppA&pwd=pwdAppA", requests[0]);
            foreach (System.Net.Sockets.TcpListener m in managers)
                m.Stop();
        }

        [Fact]
        public void ServerManagerReplyInTwoPiecesGivesTheWholeClientId()
        {
            System.Net.Sockets.TcpListener manager = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            manager.Start();
            System.Threading.Tasks.Task.Run(() =>
            {
                using (System.Net.Sockets.TcpClient client = manager.AcceptTcpClient())
                {
                    System.IO.StreamReader request = new System.IO.StreamReader(client.GetStream());
                    while (request.ReadLine().Length > 0) { }
                    byte[] head = System.Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK\r\nContent-Length: 27\r\n\r\n<HTML>clientId=");
                    client.GetStream().Write(head, 0, head.Length);
                    // The first 15 body bytes go out, then after 300 ms the last 12, making the 27
                    // announced; authenticate must keep reading to return the whole id.
                    System.Threading.Thread.Sleep(300);
                    byte[] rest = System.Text.Encoding.ASCII.GetBytes("00042</HTML>");
                    client.GetStream().Write(rest, 0, rest.Length);
                }
            });
            Assert.Equal("00042", new ServerManagerClient("127.0.0.1", ((System.Net.IPEndPoint)manager.LocalEndpoint).Port).authenticate("admin", "admin", false));
            manager.Stop();
        }
    }
}
