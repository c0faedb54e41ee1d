using System;
using System.IO;
using com.quavanex.catjsystem;
using com.quavanex.catjwsinfra;
using Xunit;

namespace PPRGenericWS.Tests
{
    /// <summary>The PPR generic services called over SOAP through the servlet, as a host hands them a request,
    /// with the descriptors shipped next to the assemblies and the PLM database stand-in.</summary>
    [Collection("Web services")]
    public class ServiceTests
    {
        /// <summary>The session of a host at http://localhost:8080/ws, made the current one.</summary>
        internal static CATSession CurrentSession()
        {
            Environment.SetEnvironmentVariable("CATInstallPath", AppDomain.CurrentDomain.BaseDirectory);
            CATSession session = new CATSession(com.quavanex.catjsystem.catjsyenv.CATEnvironment.getEnvironment("PPRGenericWS.Tests"));
            session.setProperty("HTTP.Server", "http://localhost:8080");
            session.setProperty("HTTP.ContextPath", "/ws");
            CATSession.setCurrentSession(session);
            return session;
        }

        [Fact]
        public void SessionLoginOverSoapReturnsTheSessionToken()
        {
            string db = Path.Combine(Path.GetTempPath(), "pprws-" + Guid.NewGuid().ToString("N") + ".xml");
            File.WriteAllText(db, "<plmdatabase nextid=\"10\"><object id=\"$id$(1)\" table=\"singleuser\"><attribute name=\"name\">admin</attribute>"
                + "<attribute name=\"password\">admin</attribute></object><object id=\"$id$(2)\" table=\"projectroot\"/><object id=\"$id$(3)\" table=\"archivroot\"/></plmdatabase>");
            Environment.SetEnvironmentVariable("PLM_STUB_DB", db);
            CATSession session = CurrentSession();
            string body = "<soap:Envelope xmlns:soap=\"http://www.w3.org/2003/05/soap-envelope\"><soap:Body>"
                + "<sessionLogin xmlns=\"urn:com:quavanex:PPRGenericWS:PPRGenericWSItf:IPPRGenericServices\">"
                + "<param0><UserName>admin</UserName><UserPassword>admin</UserPassword></param0></sessionLogin></soap:Body></soap:Envelope>";
            sbyte[] bytes = (sbyte[])(Array)System.Text.Encoding.UTF8.GetBytes(body);
            java.io.ByteArrayOutputStream output = new java.io.ByteArrayOutputStream();
            new CATSOAPServlet().request(null, session, new CATServletRequest("POST", "/ws/servicerouter?service=urn:com:quavanex:SelvetoIPD:IPDWSImpl:IPDGenericServices",
                "application/soap+xml", bytes.Length, new java.io.ByteArrayInputStream(bytes), output));

            string response = output.toString("UTF-8");
            Assert.Contains("sessionLoginResponse", response);
            Assert.Matches("<SessionId>[0-9]+</SessionId>", response);
            Assert.Contains("<Code>0</Code>", response);
        }
    }
}
