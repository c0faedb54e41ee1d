/*
 * Publishes the interface and service descriptions to a UDDI registry kept in a new file per test,
 * then reads them back through a separate Connection. Each test writes a settings file with
 * publisher credentials into a new temp directory and points the settings path and both registry
 * URLs at that file. It then takes the current session from ServiceTests. These environment
 * variables are process-wide, which is why the class shares the test collection with ServiceTests.
 * Every test calls publishAll(false) before publishing any tModel or service.
 */
using System;
using System.IO;
using com.quavanex.catjsystem;
using com.quavanex.catjwsinfra.uddi;
using Xunit;

namespace PPRGenericWS.Tests
{
    /// <summary>Publishing the PPR generic services to the UDDI registry (the stand-in's file) and finding them again.</summary>
    [Collection("Web services")]
    public class UddiTests
    {
        [Fact]
        public void PublishedServiceIsFoundByAnotherConnection()
        {
            // The registry is a file URI built from the new directory, and the same URI serves as
            // both inquiry and publish URL.
            string dir = Path.Combine(Path.GetTempPath(), "uddi-" + Guid.NewGuid().ToString("N")), registry = new Uri(Path.Combine(dir, "registry.bin")).AbsoluteUri;
            Directory.CreateDirectory(dir);
            // The settings hold the publisher user name and the Base64-encoded password, one
            // key=value pair per line.
            File.WriteAllText(Path.Combine(dir, "UDDIRegistry.CATSettings"), "CATUDDIPublisherUsr=publisher\nCATUDDIPublisherPwd="
                + Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes("secret")) + "\n");
            Environment.SetEnvironmentVariable("CATUserSettingPath", dir);
            Environment.SetEnvironmentVariable("CATUDDIInquiryURL", registry);
            Environment.SetEnvironmentVariable("CATUDDIPublishURL", registry);
            CATSession session = ServiceTests.CurrentSession();
            string itf = "urn:com:quavanex:PPRGenericWS:PPRGenericWSItf:IPPRGenericServices", service = "urn:com:quavanex:SelvetoIPD:IPDWSImpl:IPDGenericServices";

            // This Connection is built from the session alone, so the registry it writes to comes
            // from the environment set above.
            Connection publisher = new Connection(session);
            publisher.getPublishProxy().publishAll(false);
            // The false flag here is the same parameter that the overwrite test passes as true.
            InterfacePublish.publishPortTypeTModel(publisher, false, "IPPRGenericServices", itf, "http://localhost:8080/ws/IPPRGenericServices.wsdl");
            InterfacePublish.publishBindingTModel(publisher, false, "IPPRGenericServices", itf, "http://localhost:8080/ws/IPPRGenericServices.wsdl");
            ServicePublish.publishBusinessService(publisher, false, service, itf);

            // A second Connection on the same session reads back what the first one published.
            Connection reader = new Connection(session);
            // Services are found through the port type tModel key, which is looked up by the
            // interface's local name.
            java.util.Vector services = reader.getInquiryProxy().getBusinessServices(reader.getInquiryProxy().getPortTypeTModelKey("IPPRGenericServices"));
            Assert.Equal(1, services.size());
            com.quavanex.catjwsinfra.uddi.model.BusinessServiceInfo found = (com.quavanex.catjwsinfra.uddi.model.BusinessServiceInfo)services.elementAt(0);
            Assert.Equal("IPDGenericServices", found.getServiceName());
            // The expected access point uses the session's server and context path plus the
            // service URN with its colons turned into exclamation marks.
            Assert.Equal("http://localhost:8080/ws/servicerouter?service=urn!com!quavanex!SelvetoIPD!IPDWSImpl!IPDGenericServices", found.getBindingTemplateInfo().getAccessPoint());
        }

        /// <summary>A new registry file of the UDDI stand-in as inquiry and publish URL, with its publisher in the settings; the current session.</summary>
        static CATSession NewRegistry(out string registry)
        {
            string dir = Path.Combine(Path.GetTempPath(), "uddi-" + Guid.NewGuid().ToString("N"));
            // The out parameter hands tests the file URI, so they can build a Connection from
            // explicit URLs.
            registry = new Uri(Path.Combine(dir, "registry.bin")).AbsoluteUri;
            Directory.CreateDirectory(dir);
            File.WriteAllText(Path.Combine(dir, "UDDIRegistry.CATSettings"), "CATUDDIPublisherUsr=publisher\nCATUDDIPublisherPwd="
                + Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes("secret")) + "\n");
            Environment.SetEnvironmentVariable("CATUserSettingPath", dir);
            Environment.SetEnvironmentVariable("CATUDDIInquiryURL", registry);
            Environment.SetEnvironmentVariable("CATUDDIPublishURL", registry);
            return ServiceTests.CurrentSession();
        }

        [Fact]
        public void OverwritingThePublishedServiceKeepsOneOfEach()
        {
            string registry;
            CATSession session = NewRegistry(out registry);
            string itf = "urn:com:quavanex:PPRGenericWS:PPRGenericWSItf:IPPRGenericServices", service = "urn:com:quavanex:SelvetoIPD:IPDWSImpl:IPDGenericServices";
            Connection publisher = new Connection(session);
            publisher.getPublishProxy().publishAll(false);
            // Publishing the same three entries twice with the flag set to true must leave exactly
            // one port type tModel, one binding tModel and one service, as the assertions below
            // check.
            for (int i = 0; i < 2; i++)
            {
                InterfacePublish.publishPortTypeTModel(publisher, true, "IPPRGenericServices", itf, "http://localhost:8080/ws/IPPRGenericServices.wsdl");
                InterfacePublish.publishBindingTModel(publisher, true, "IPPRGenericServices", itf, "http://localhost:8080/ws/IPPRGenericServices.wsdl");
                ServicePublish.publishBusinessService(publisher, true, service, itf);
            }

            Inquiry reader = new Connection(session).getInquiryProxy();
            Assert.Equal(1, reader.getPortTypeTModelKeys().size());
            Assert.Equal(1, reader.getBindingTModelKeys().size());
            Assert.Equal(1, reader.getBusinessServices(reader.getPortTypeTModelKey("IPPRGenericServices")).size());
        }

        [Fact]
        public void BindingTModelInfosKeepTheBindingKeyApartFromItsPortType()
        {
            string registry;
            CATSession session = NewRegistry(out registry);
            string itf = "urn:com:quavanex:PPRGenericWS:PPRGenericWSItf:IPPRGenericServices";
            Connection publisher = new Connection(session);
            publisher.getPublishProxy().publishAll(false);
            InterfacePublish.publishPortTypeTModel(publisher, false, "IPPRGenericServices", itf, "http://localhost:8080/ws/IPPRGenericServices.wsdl");
            InterfacePublish.publishBindingTModel(publisher, false, "IPPRGenericServices", itf, "http://localhost:8080/ws/IPPRGenericServices.wsdl");

            Inquiry reader = new Connection(session).getInquiryProxy();
            java.util.Vector infos = reader.getBindingTModelInfos();
            Assert.Equal(1, infos.size());
            com.quavanex.catjwsinfra.uddi.model.BindingTModelInfo info = (com.quavanex.catjwsinfra.uddi.model.BindingTModelInfo)infos.elementAt(0);
            // The binding tModel's own key is looked up through Utils.getBindingLocalName, and the
            // info must carry the port type key as a separate value, not in place of it.
            Assert.Equal(reader.getBindingTModelKey(Utils.getBindingLocalName("IPPRGenericServices")), info.getTModelKey());
            Assert.Equal(reader.getPortTypeTModelKey("IPPRGenericServices"), info.getPortTypeTModelKey());
            // Looking up the binding info by the port type key must lead to the same binding
            // tModel.
            info = reader.getBindingTModelInfo(reader.getPortTypeTModelKey("IPPRGenericServices"));
            Assert.Equal(reader.getBindingTModelKey(Utils.getBindingLocalName("IPPRGenericServices")), info.getTModelKey());
        }

        [Fact]
        public void ConnectionWithGivenCredentialsPublishes()
        {
            string registry;
            CATSession session = NewRegistry(out registry);
            // Inquiry URL, publish URL, user and Base64 password are passed directly here, with
            // values that match the settings file.
            Connection publisher = new Connection(registry, registry, "publisher", Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes("secret")));
            publisher.getPublishProxy().publishAll(false);
            // A non-null business entity after publishAll shows that the publish reached the
            // registry a session-based Connection reads.
            Assert.NotNull(new Connection(session).getInquiryProxy().getBusinessEntityInfo());
        }
    }
}
