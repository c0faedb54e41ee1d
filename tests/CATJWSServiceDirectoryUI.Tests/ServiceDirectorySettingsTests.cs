/*
 * Checks the Settings tab of the service directory dialog from typing to stored values. Text is
 * typed into its fields and saved with the save button, and it must then appear in the session's
 * environment file and settings. A second controller built later on the same session must read
 * those values back. Each test starts from a new session made by LayoutTests.NewSession, so the
 * environment file begins without these keys.
 */
using System.Windows.Forms;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsysetting;
using com.quavanex.catjwsnameserver.catjwsservicedirectoryui;
using Xunit;

namespace CATJWSServiceDirectoryUI.Tests
{
    [Collection("dialogs")]
    public class ServiceDirectorySettingsTests
    {
        [Fact]
        public void SavedProxySettingsAreReadBack()
        {
            CATSession session = LayoutTests.NewSession();
            ServiceDirectoryController saving = new ServiceDirectoryController(null, "ServiceDirectory");
            Form form = (Form)saving.getControl();
            form.Show();
            TabControl tabs = (TabControl)saving._tabPage.getControl();
            // Button.PerformClick raises Click only when the button can be selected, which needs
            // it visible and enabled. That is why the form is shown and the Settings tab selected
            // before any click.
            tabs.SelectedTab = tabs.TabPages["UserDialogSettings"];
            LayoutTests.Find(saving, "UserDialogSettings", "TextFieldPublishUri").Text = "http://localhost:8080/jws";
            LayoutTests.Find(saving, "UserDialogSettings", "TextFieldProxyUsername").Text = "proxyuser";
            LayoutTests.Find(saving, "UserDialogSettings", "TextFieldProxyPassword").Text = "proxypass";
            ((Button)LayoutTests.Find(saving, "UserDialogSettings", "ButtonSave")).PerformClick();
            // The feedback label is checked first, so a failed save shows up apart from a failed
            // read-back.
            Assert.Equal("Settings saved", LayoutTests.Find(saving, "UserDialogSettings", "LabelFeedback").Text);
            // the first save caches the directory proxy in the session
            Assert.NotNull(session.getProperty(ServiceDirectoryController.SERVICE_DIRECTORY_PROPERTY));
            form.Close();

            // This controller is built after the first form is closed, on the same current
            // session, so its fields can only come from what the save stored.
            ServiceDirectoryController reading = new ServiceDirectoryController(null, "ServiceDirectory");
            Assert.Equal("proxyuser", LayoutTests.Find(reading, "UserDialogSettings", "TextFieldProxyUsername").Text);
            Assert.Equal("proxypass", LayoutTests.Find(reading, "UserDialogSettings", "TextFieldProxyPassword").Text);
            // the names the directory client's proxy login (016 InternalServiceManager) reads
            Assert.Equal("proxyuser", new CATSetting(session.getEnv(), true).getString("ProxyConfig", "ServiceDirectoryProxyUsr", null));
        }

        [Fact]
        public void UriThatIsNoUrlIsSavedAsTypedAndEmptyUriRemovesTheSetting()
        {
            CATSession session = LayoutTests.NewSession();
            ServiceDirectoryController top = new ServiceDirectoryController(null, "ServiceDirectory");
            Form form = (Form)top.getControl();
            form.Show();
            TabControl tabs = (TabControl)top._tabPage.getControl();
            tabs.SelectedTab = tabs.TabPages["UserDialogSettings"];
            Control uri = LayoutTests.Find(top, "UserDialogSettings", "TextFieldPublishUri");
            Button save = (Button)LayoutTests.Find(top, "UserDialogSettings", "ButtonSave");
            // getName gives the path of the environment file made by NewSession; it is read
            // directly to see the lines the save wrote.
            string file = session.getEnv().getName();

            // A value with spaces that is no URL: the save still reports success and writes it
            // unchanged as a key=value line.
            uri.Text = "localhost 18611 ws";
            save.PerformClick();
            Assert.Equal("Settings saved", LayoutTests.Find(top, "UserDialogSettings", "LabelFeedback").Text);
            Assert.Contains("CATJWSServiceDirectory=localhost 18611 ws", System.IO.File.ReadAllLines(file));

            // Saving an empty URI removes the key from the file instead of writing an empty value,
            // so no line with the key remains.
            uri.Text = "";
            save.PerformClick();
            Assert.Equal("Settings saved", LayoutTests.Find(top, "UserDialogSettings", "LabelFeedback").Text);
            Assert.DoesNotContain("CATJWSServiceDirectory=", System.IO.File.ReadAllText(file));
            form.Close();
        }
    }
}
