/*
 * Runs IGreeter calls end to end. Host deploys descriptors for two services sharing one interface,
 * makes them the current environment and serves them through the SOAP servlet on a local
 * HttpListener. Proxies built from the interface descriptor then call over the SOAP or binary
 * transport, checking arrays, directory queries, replica type matching, and how service faults,
 * other errors and transport failures reach the caller as CATServiceException.
 */
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.catjwsitools.frontend.modelimpl;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.catjwsinfra.directory;
using com.quavanex.catjwsinfra.transport.bin;
using com.quavanex.catjwsinfra.transport.soap;
using Xunit;

namespace CATJWSInfraTransport.Tests
{
    /// <summary>A service interface written the Java way: every method throws CATServiceException.</summary>
    [com.ms.vjsharp.cor.JavaInterface]
    public interface IGreeter
    {
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        string greet(string name, int times);
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        int sum(int[] values);
        [com.ms.vjsharp.cor.JavaThrownExceptions("1;com/quavanex/catjwsinfra/CATServiceException;")]
        string[] split(string text);
    }

    public class Greeter : IGreeter
    {
        /// <summary>
        /// A negative count throws a coded service fault with the name as its argument, and zero
        /// throws a plain Java exception. Otherwise the greeting repeats, so greet("Ann", 2) gives
        /// "Hello Ann. Hello Ann. ".
        /// </summary>
        public string greet(string name, int times) { if (times < 0) throw new CATServiceException(4711, new[] { name }); if (times == 0) throw new java.lang.IllegalStateException("no greeting for " + name); return string.Concat(System.Linq.Enumerable.Repeat("Hello " + name + ". ", times)); }
        public int sum(int[] values) { return System.Linq.Enumerable.Sum(values); }
        public string[] split(string text) { return text.Split(','); }
    }

    /// <summary>
    /// Both test classes share the Current environment collection, so xUnit runs them one at a time
    /// while they set the current environment.
    /// </summary>
    [Collection("Current environment")]
    public class TransportTests
    {
        /// <summary>
        /// Host runs once, when the class's static fields are initialized, so every test here
        /// shares one server and one deployment.
        /// </summary>
        private static readonly string Url = Host();

        /// <summary>
        /// Deploys the Greeter descriptors under a new CATInstallPath and serves
        /// /servicerouter?service=... on 127.0.0.1 through the SOAP servlet; returns the service URL.
        /// </summary>
        private static string Host()
        {
            string dir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName());
            string fw = System.IO.Path.Combine(dir, "resources", "descriptors", "internal", "route", "fw");
            System.IO.Directory.CreateDirectory(fw);
            // The interface descriptor maps the Greeter id to IGreeter; the two service
            // descriptors below give different service ids for the same interface and
            // implementation.
            System.IO.File.WriteAllText(System.IO.Path.Combine(fw, "Greeter.xmlid"), "<interface><id>urn:com:quavanex:route:fw:Greeter</id><javaInterface>" + typeof(IGreeter).FullName + "</javaInterface></interface>");
            foreach (string name in new[] { "GreeterService", "OtherGreeterService" })
                System.IO.File.WriteAllText(System.IO.Path.Combine(fw, name + ".xmlsd"), "<service><id>urn:com:quavanex:route:fw:" + name + "</id><interfaceId>urn:com:quavanex:route:fw:Greeter</interfaceId><implementation>" + typeof(Greeter).FullName + "</implementation><language>java</language></service>");
            CATEnvironment env = new CATEnvironment(null);
            env.setValue("CATInstallPath", dir);
            CATServiceUtilities.getInstance().setCurrentEnvironment(env);

            int port = FreePort();
            System.Net.HttpListener listener = new System.Net.HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            CATSOAPServlet servlet = new CATSOAPServlet();
            // One background thread serves every request in turn with a single session that holds
            // the server address and an empty context path; being a background thread, it does not
            // keep the test process alive.
            new System.Threading.Thread(() =>
            {
                CATSession session = new CATSession(env);
                session.setProperty("HTTP.Server", "http://127.0.0.1:" + port);
                session.setProperty("HTTP.ContextPath", "");
                CATSession.setCurrentSession(session);
                while (true)
                {
                    System.Net.HttpListenerContext c = listener.GetContext();
                    System.IO.MemoryStream body = new System.IO.MemoryStream();
                    c.Request.InputStream.CopyTo(body);
                    java.io.ByteArrayOutputStream output = new java.io.ByteArrayOutputStream();
                    // The request carries the method, raw URL, content type and length; the cast
                    // through System.Array lets the CLR treat the body's byte[] as sbyte[] without
                    // copying, since both element types are one byte wide.
                    CATServletRequest request = new CATServletRequest(c.Request.HttpMethod, c.Request.RawUrl, c.Request.ContentType, (int)c.Request.ContentLength64,
                        new java.io.ByteArrayInputStream((sbyte[])(System.Array)body.ToArray()), output);
                    servlet.request("", session, request);
                    byte[] bytes = (byte[])(System.Array)output.toByteArray();
                    // Status and content type are read from the request object after the servlet
                    // has run; then the reply bytes are written and the response closed.
                    c.Response.StatusCode = request.getStatus();
                    c.Response.ContentType = request.getContentType();
                    c.Response.OutputStream.Write(bytes, 0, bytes.Length);
                    c.Response.Close();
                }
            }) { IsBackground = true }.Start();
            return "http://127.0.0.1:" + port + "/servicerouter?service=urn:com:quavanex:route:fw:GreeterService";
        }

        private static int FreePort()
        {
            // Binding port 0 makes the system pick a free loopback port, which is read and then
            // released.
            System.Net.Sockets.TcpListener probe = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            probe.Start();
            int port = ((System.Net.IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }

        private static IGreeter Proxy(IWsClientTransport transport, string url = null)
        {
            // The proxy is typed by the interface descriptor found by id and sends through the
            // given transport, to the test server unless another URL is given.
            return (IGreeter)GenericRemoteProxy.createProxy(InterfaceDescriptor.getDescriptor("urn:com:quavanex:route:fw:Greeter"), url ?? Url, transport);
        }

        [Fact]
        public void SoapArrayParameterReachesTheService()
        {
            Assert.Equal(10, Proxy(new IWsClientTransportDsSoapImpl()).sum(new[] { 1, 2, 3, 4 }));
        }

        [Fact]
        public void SoapArrayResultIsAStringArray()
        {
            Assert.Equal(new[] { "a", "b", "c" }, Proxy(new IWsClientTransportDsSoapImpl()).split("a,b,c"));
        }

        [Fact]
        public void UntypedReplicaParameterTypeIsFoundInASetHoldingATypedOne()
        {
            java.util.HashSet types = new java.util.HashSet();
            types.add(new ReplicaType(new javax.xml.@namespace.QName("urn:com:quavanex:plmdataset:Parts", "Parts"), null, null));
            // contains finding the untyped entry means ReplicaType treats the untyped name as
            // equal to a typed one, with hash codes that let the HashSet reach it.
            Assert.True(types.contains(new ReplicaType(IReplicaType_Fields.UNTYPED_QNAME, null, null)));
        }

        [Fact]
        public void SoapServiceDirectoryQueryReturnsEveryServiceWithItsInterface()
        {
            // The directory is reached at the same servlet by replacing everything after service=
            // with CATServiceDirectory.
            IServiceDirectory directory = (IServiceDirectory)GenericRemoteProxy.createProxy(new InterfaceDescriptor("CATServiceDirectory", typeof(IServiceDirectory).FullName, null, null, null),
                Url.Substring(0, Url.IndexOf('=') + 1) + "CATServiceDirectory", new IWsClientTransportDsSoapImpl());
            ServiceInfo[] services = directory.queryServices(new CategorizationInfo[0]);
            // Ids are sorted ordinally because the query's order is not checked; an empty criteria
            // array is expected to return both deployed services.
            Assert.Equal(new[] { "urn:com:quavanex:route:fw:GreeterService", "urn:com:quavanex:route:fw:OtherGreeterService" }, System.Linq.Enumerable.OrderBy(System.Linq.Enumerable.Select(services, s => s.getServiceId()), id => id, System.StringComparer.Ordinal));
            Assert.All(services, s => Assert.Equal("urn:com:quavanex:route:fw:Greeter", s.getInterface().getInterfaceId()));
        }

        [Fact]
        public void LocalServiceDirectoryQueryWithACriterionSkipsAServiceWithoutCategorizations()
        {
            com.quavanex.catjwsinfra.directory.impl.LocalServiceDirectory directory = new com.quavanex.catjwsinfra.directory.impl.LocalServiceDirectory();
            ServiceInfo plain = new ServiceInfo();
            plain.setServiceId("urn:com:quavanex:route:fw:PlainService");
            CategorizationInfo criterion = new CategorizationInfo();
            criterion.setName("site");
            criterion.setValue("plant 7");
            // Adding needs the directory unlocked; the finally block removes the added service and
            // locks the directory again even when the assertion fails.
            directory.unlock();
            try
            {
                directory.addServices(new[] { plain });
                Assert.Empty(directory.queryServices(new[] { criterion }));
            }
            finally
            {
                directory.removeServices(new[] { plain.getServiceId() });
                directory.@lock();
            }
        }

        [Fact]
        public void SoapServiceFaultReachesTheCallerWithItsCode()
        {
            // The empty name must come back as an empty string, not null, among the fault's
            // arguments.
            CATServiceException e = Assert.Throws<CATServiceException>(() => Proxy(new IWsClientTransportDsSoapImpl()).greet("", -1));
            Assert.Equal(4711, e.getErrorCode());
            Assert.Equal(new[] { "" }, e.getErrorArguments());
        }

        [Fact]
        public void OtherServiceErrorReachesTheCallerWithItsMessage()
        {
            CATServiceException e = Assert.Throws<CATServiceException>(() => Proxy(new IWsClientTransportDsBinImpl()).greet("Ann", 0));
            // IllegalStateException is not a CATServiceException, yet through the binary transport
            // it reaches the caller as one whose message keeps the original text.
            Assert.Contains("no greeting for Ann", e.getMessage());
        }

        [Fact]
        public void TransportErrorThroughTheProxyReachesTheCaller()
        {
            // Nothing listens on the freshly freed port, so the connection fails and the proxy is
            // expected to raise CATServiceException.
            Assert.Throws<CATServiceException>(() => Proxy(new IWsClientTransportDsBinImpl(), "http://127.0.0.1:" + FreePort() + "/servicerouter?service=x").greet("Ann", 1));
        }
    }
}
