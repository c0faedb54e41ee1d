using com.quavanex.catjdialog;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
using com.quavanex.catjwsnameserver.catjwsservicedirectoryui;
using Xunit;

namespace CATJWSServiceDirectoryUI.Tests
{
    [Collection("dialogs")]
    public class ServiceDirectorySettingsTests
    {
        private static ServiceDirectorySettings NewDialog(CATDialog parent)
        {
            ServiceDirectorySettings d = new ServiceDirectorySettings(parent, "Settings");
            d._textFieldPublishUri = new CATTextField(d, "PublishUri");
            d._textFieldRemoteUsername = new CATTextField(d, "RemoteUsername");
            d._textFieldRemotePassword = new CATTextField(d, "RemotePassword");
            d._textFieldTrustStorePassword = new CATTextField(d, "TrustStorePassword");
            d._textFieldKeyStorePassword = new CATTextField(d, "KeyStorePassword");
            d._textFieldProxyUsername = new CATTextField(d, "ProxyUsername");
            d._textFieldProxyPassword = new CATTextField(d, "ProxyPassword");
            d._labelFeedback = new CATLabel(d, "Feedback");
            return d;
        }

        [Fact]
        public void SavedProxySettingsAreReadBack()
        {
            string dir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName());
            System.IO.Directory.CreateDirectory(dir);
            CATEnvironment env = new CATEnvironment(System.IO.Path.Combine(dir, "test.env"));
            env.setValue("CATUserSettingPath", dir);
            CATSession.setCurrentSession(new CATSession(env));
            CATUserDialog top = new CATUserDialog(null, "ServiceDirectory", "ServiceDirectory");

            ServiceDirectorySettings saving = NewDialog(top);
            saving._textFieldPublishUri.setText("http://localhost:8080/jws");
            saving._textFieldProxyUsername.setText("proxyuser");
            saving._textFieldProxyPassword.setText("proxypass");
            saving.onSave(saving, null, null);

            ServiceDirectorySettings reading = NewDialog(top);
            reading.onCreate(reading, null, null);
            Assert.Equal("proxyuser", reading._textFieldProxyUsername.getText());
            Assert.Equal("proxypass", reading._textFieldProxyPassword.getText());
            // the names the directory client's proxy login (016 InternalServiceManager) reads
            Assert.Equal("proxyuser", new CATSetting(env, true).getString("ProxyConfig", "ServiceDirectoryProxyUsr", null));
        }
    }
}
