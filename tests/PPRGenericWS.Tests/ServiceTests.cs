/*
 * Exercises the PPR generic services in three ways: through a remote proxy against a host running
 * on an in-process thread, by posting a raw SOAP envelope straight into the servlet, and against a
 * separate host process queried through its service directory. CurrentSession and SampleDatabase
 * change process-wide environment variables and the current session, so tests that touch the
 * database call SampleDatabase before CurrentSession. The shared xUnit collection keeps these
 * tests from running in parallel with each other and with the UDDI tests. Router starts its host
 * at most once per process, and both transport cases reuse that host.
 */
using System;
using System.IO;
using com.quavanex.catjsystem;
using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.catjwsitype;
using com.quavanex.pprgenericws;
using Xunit;
using ReplicaHolder = com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder;

namespace PPRGenericWS.Tests
{
    /// <summary>The PPR generic services called over SOAP through the servlet, as a host hands them a request, and through
    /// the framework's remote proxy against the example host, with the descriptors shipped next to the assemblies and the
    /// PLM database stand-in.</summary>
    [Collection("Web services")]
    public class ServiceTests
    {
        /// <summary>The session of a host at http://localhost:8080/ws, made the current one.</summary>
        internal static CATSession CurrentSession()
        {
            // The install path is the test output directory, and it is set before the environment
            // object is created.
            Environment.SetEnvironmentVariable("CATInstallPath", AppDomain.CurrentDomain.BaseDirectory);
            CATSession session = new CATSession(com.quavanex.catjsystem.catjsyenv.CATEnvironment.getEnvironment("PPRGenericWS.Tests"));
            session.setProperty("HTTP.Server", "http://localhost:8080");
            // The context path matches the /ws prefix of the request path that
            // SessionLoginOverSoapReturnsTheSessionToken posts.
            session.setProperty("HTTP.ContextPath", "/ws");
            // The session is made current for the whole process, so each call replaces the session
            // set by the one before.
            CATSession.setCurrentSession(session);
            return session;
        }

        /// <summary>A copy of the PLM stand-in's sample database (stubs/ERGOPLANDOIMPLLib/data/plmdb.xml) as PLM_STUB_DB. The stand-in
        /// loads its database once per process, so every test here works on the same content.</summary>
        static void SampleDatabase()
        {
            // A new GUID-named copy per call leaves the plmdb.xml shipped next to the assemblies
            // unchanged.
            string db = Path.Combine(Path.GetTempPath(), "pprws-" + Guid.NewGuid().ToString("N") + ".xml");
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plmdb.xml"), db);
            Environment.SetEnvironmentVariable("PLM_STUB_DB", db);
        }

        /// <summary>The example host (examples/WSHost) serving on a free loopback port; its service router URL.</summary>
        static readonly Lazy<string> Router = new Lazy<string>(() =>
        {
            // Binding to port 0 lets the OS pick a free loopback port, and stopping the listener
            // releases it so the host can bind the same number.
            System.Net.Sockets.TcpListener probe = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            probe.Start();
            int port = ((System.Net.IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            // The host runs on a background thread so it cannot keep the test process alive, and
            // Lazy runs this only on the first read of Router.Value.
            new System.Threading.Thread(() => WSHost.Program.Main(new[] { "http://127.0.0.1:" + port + "/ws/" })) { IsBackground = true }.Start();
            // The loop polls up to 100 times at 100 ms, about ten seconds, until a TCP connect
            // succeeds. If no connect succeeds, the loop simply ends and the first request is the
            // one that fails.
            for (int i = 0; i < 100; i++)
                try { new System.Net.Sockets.TcpClient("127.0.0.1", port).Close(); break; } catch (System.Net.Sockets.SocketException) { System.Threading.Thread.Sleep(100); }
            // Callers append the service name to this query string, as the proxy test does.
            return "http://127.0.0.1:" + port + "/ws/servicerouter?service=";
        });

        /// <summary>
        /// The theory runs once with the SOAP transport and once with the binary transport, both
        /// against the same host.
        /// </summary>
        [Theory]
        [InlineData(typeof(com.quavanex.catjwsinfra.transport.soap.IWsClientTransportDsSoapImpl))]
        [InlineData(typeof(com.quavanex.catjwsinfra.transport.bin.IWsClientTransportDsBinImpl))]
        public void HolderResultsReachTheCallerThroughTheRemoteProxy(Type transport)
        {
            SampleDatabase();
            CurrentSession();
            // The descriptor is looked up by the interface URN, while the endpoint names the
            // implementation service. Every proxy call goes through the transport instance created
            // from the theory argument.
            IPPRGenericServices2 ppr = (IPPRGenericServices2)GenericRemoteProxy.createProxy(InterfaceDescriptor.getDescriptor("urn:com:quavanex:PPRGenericWS:PPRGenericWSItf:IPPRGenericServices"),
                Router.Value + "urn:com:quavanex:SelvetoIPD:IPDWSImpl:IPDGenericServices", (IWsClientTransport)Activator.CreateInstance(transport));

            SessionTokenHolder token = new SessionTokenHolder();
            // sessionLogin fills the token holder, and code 0 is required before token.value is
            // used in the later calls.
            Assert.Equal(0, ppr.sessionLogin(new UserNamePassword("admin", "admin"), null, token).getCode());
            ReplicaHolder project = new ReplicaHolder();
            // The object is fetched by its identifier bytes into the ReplicaHolder, with a select
            // clause that asks only for name.
            ppr.getObject(token.value, new Identifier(com.ms.vjsharp.lang.StringImpl.getBytes("00000000-0000-4000-8000-000000000004"), null), new SelectClause("SELECT name FROM ergoproject"), project);
            // The result is read as first class, first instance, value at index 1, which the test
            // expects to hold the project name.
            Assert.Equal("Project 1", project.value.getClasses().getItem(0).getInstances().getItem(0).getValue(1));
            IntHolder count = new IntHolder();
            // The expected count of 2 comes from the sample database content, which every test in
            // the process shares.
            ppr.queryObjectsCount(token.value, new SelectExpression("SELECT name FROM ergoproject"), count);
            Assert.Equal(2, count.value);
        }

        [Fact]
        public void FreshHostAnswersADirectoryQueryFirst()
        {
            // This uses the same free-port probe as Router, but here the host runs as its own mono
            // process, so it starts with none of the state left by other tests.
            System.Net.Sockets.TcpListener probe = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            probe.Start();
            int port = ((System.Net.IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            var start = new System.Diagnostics.ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WSHost.exe") + "\" http://127.0.0.1:" + port + "/ws/") { UseShellExecute = false };
            // The child gets CATInstallPath through its start info, not through this process's
            // environment.
            start.EnvironmentVariables["CATInstallPath"] = AppDomain.CurrentDomain.BaseDirectory;
            // Kill in finally stops the host even when an assertion throws, because disposing the
            // Process object alone does not end the child.
            using (var host = System.Diagnostics.Process.Start(start))
                try
                {
                    for (int i = 0; i < 100; i++)
                        try { new System.Net.Sockets.TcpClient("127.0.0.1", port).Close(); break; } catch (System.Net.Sockets.SocketException) { System.Threading.Thread.Sleep(100); }
                    var web = new System.Net.WebClient();
                    web.Headers.Add("Content-Type", "application/soap+xml");
                    // A SOAP 1.2 envelope posted to the directory service asks for the access
                    // point of the implementation service by its URN.
                    string response = web.UploadString("http://127.0.0.1:" + port + "/ws/servicerouter?service=CATServiceDirectory", "<soap:Envelope xmlns:soap=\"http://www.w3.org/2003/05/soap-envelope\"><soap:Body>"
                        + "<queryService xmlns=\"CATServiceDirectory\"><param0>urn:com:quavanex:SelvetoIPD:IPDWSImpl:IPDGenericServices</param0></queryService></soap:Body></soap:Envelope>");
                    // In the returned access point, the colons of the service URN appear as
                    // exclamation marks.
                    Assert.Contains("<AccessPoint>http://127.0.0.1:" + port + "/ws/servicerouter?service=urn!com!quavanex!SelvetoIPD!IPDWSImpl!IPDGenericServices</AccessPoint>", response);
                }
                finally { host.Kill(); }
        }

        [Fact]
        public void SessionLoginOverSoapReturnsTheSessionToken()
        {
            SampleDatabase();
            CATSession session = CurrentSession();
            string body = "<soap:Envelope xmlns:soap=\"http://www.w3.org/2003/05/soap-envelope\"><soap:Body>"
                + "<sessionLogin xmlns=\"urn:com:quavanex:PPRGenericWS:PPRGenericWSItf:IPPRGenericServices\">"
                + "<param0><UserName>admin</UserName><UserPassword>admin</UserPassword></param0></sessionLogin></soap:Body></soap:Envelope>";
            // The double cast reinterprets the byte array as sbyte[], which the CLR allows between
            // same-size integer arrays.
            sbyte[] bytes = (sbyte[])(Array)System.Text.Encoding.UTF8.GetBytes(body);
            java.io.ByteArrayOutputStream output = new java.io.ByteArrayOutputStream();
            // The servlet is driven directly, with a null first argument and in-memory streams, so
            // no socket is involved and the reply lands in output.
            new CATSOAPServlet().request(null, session, new CATServletRequest("POST", "/ws/servicerouter?service=urn:com:quavanex:SelvetoIPD:IPDWSImpl:IPDGenericServices",
                "application/soap+xml", bytes.Length, new java.io.ByteArrayInputStream(bytes), output));

            string response = output.toString("UTF-8");
            Assert.Contains("sessionLoginResponse", response);
            // The session id is only checked to be all digits, not compared with any particular
            // value.
            Assert.Matches("<SessionId>[0-9]+</SessionId>", response);
            Assert.Contains("<Code>0</Code>", response);
        }
    }
}
