/*
 * Checks that ServiceInfoModel, filtered by an interface id, lists only the services whose
 * interface has that id. Two services go straight into the inquiry's cache under the
 * implementations key: svc1 with interface urn:calc and svc2 with no interface. The filter must
 * leave exactly one key, svc1, without failing on svc2's missing interface.
 */
using com.quavanex.catjwsinfra.directory;
using com.quavanex.catjwsnameserver.catjwsservicedirectoryui;
using Xunit;

namespace CATJWSServiceDirectoryUI.Tests
{
    [Collection("dialogs")]
    public class ServiceInfoModelTests
    {
        [Fact]
        public void FilterSkipsServicesWithoutInterface()
        {
            LayoutTests.NewSession();
            ServiceDirectoryInquiry inquiry = new ServiceDirectoryInquiry();
            InterfaceInfo calc = new InterfaceInfo();
            calc.setInterfaceId("urn:calc");
            ServiceInfo withInterface = new ServiceInfo();
            withInterface.setServiceId("svc1");
            withInterface.setInterface(calc);
            ServiceInfo withoutInterface = new ServiceInfo();
            withoutInterface.setServiceId("svc2");
            java.util.Hashtable services = new java.util.Hashtable();
            services.put("svc1", withInterface);
            services.put("svc2", withoutInterface);
            inquiry.cacheData(ServiceDirectoryInquiry.CACHED_DATA_KEY_IMPLEMENTATIONS, services);

            ServiceInfoModel model = new ServiceInfoModel(inquiry);
            model.setFilter("urn:calc");
            Assert.Equal(1, model.getKeyCount());
            // getKeys fills the array from index 0, so it is sized for the one key expected.
            string[] keys = new string[1];
            model.getKeys(0, keys);
            Assert.Equal(new[] { "svc1" }, keys);
        }
    }
}
