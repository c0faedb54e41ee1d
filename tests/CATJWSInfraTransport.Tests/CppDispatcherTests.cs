using com.quavanex.catjwsinfra.catjwsicppdispatcher;
using Xunit;

namespace CATJWSInfraTransport.Tests
{
    /// <summary>The dispatcher between the services and a C++ host: the host's environment, its listener and the server manager simulator.</summary>
    public class CppDispatcherTests
    {
        [Fact]
        public void EmptyEnvironmentValueKeepsTheFollowingPairs()
        {
            java.util.Hashtable variables = Environment.convertToMap("4;PATH0;3;abc2;xy");
            Assert.Equal("", variables.get("PATH"));
            Assert.Equal("xy", variables.get("abc"));
        }

        [Fact]
        public void ShutdownEndsAListenerThatTheHostParked()
        {
            System.Net.Sockets.TcpListener host = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            host.Start();
            ServerListener.bind("127.0.0.1", ((System.Net.IPEndPoint)host.LocalEndpoint).Port, null);
            using (System.Net.Sockets.TcpClient connection = host.AcceptTcpClient())
            {
                connection.GetStream().WriteByte((byte)'Q');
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
            probe.Stop();
            java.lang.System.getProperties().put("CATJWS_SIMULATION_SERVER", "true");
            try
            {
                ServerManagerLauncher launcher = new ServerManagerLauncher();
                launcher.start(port);
                launcher.stop();
                launcher.start(port);
                launcher.stop();
            }
            finally
            {
                java.lang.System.getProperties().remove("CATJWS_SIMULATION_SERVER");
            }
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
