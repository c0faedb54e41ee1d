using System.Windows.Forms;
using com.quavanex.catjdialog;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
using com.quavanex.catjwsnameserver.catjwsservicedirectoryui;
using Xunit;

namespace CATJWSServiceDirectoryUI.Tests
{
    [Collection("dialogs")] // one thread at a time: Windows Forms and the current CATSession
    public class LayoutTests
    {
        /// <summary>A session whose environment is a new file in a new folder, which also holds its settings; the dialogs' definitions and catalogs are next to the tests.</summary>
        internal static CATSession NewSession()
        {
            string dir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName());
            System.IO.Directory.CreateDirectory(dir);
            CATEnvironment env = new CATEnvironment(System.IO.Path.Combine(dir, "test.env"));
            env.setValue("CATUserSettingPath", dir);
            env.setValue("CATInstallPath", System.AppDomain.CurrentDomain.BaseDirectory);
            CATSession session = new CATSession(env);
            CATSession.setCurrentSession(session);
            return session;
        }

        /// <summary>The control of the element of that name in the tab of that name.</summary>
        internal static Control Find(CATDialog top, string tab, string name)
        {
            return top.getControl().Controls.Find(tab, true)[0].Controls.Find(name, true)[0];
        }

        [Fact]
        public void DialogElementsStandOneUnderTheOther()
        {
            NewSession();
            ServiceDirectoryController top = new ServiceDirectoryController(null, "ServiceDirectory");
            top.getControl().CreateControl();
            top.getControl().PerformLayout();

            TabControl tabs = (TabControl)top._tabPage.getControl();
            Assert.Equal(new[] { "Publish", "Settings" }, new[] { tabs.TabPages[0].Text, tabs.TabPages[1].Text }); // the inquiry stays locked
            Assert.Equal(2, tabs.TabPages.Count);
            Control[] elements = { Find(top, "UserDialogSettings", "LabelPublishUri"), Find(top, "UserDialogSettings", "TextFieldPublishUri"),
                Find(top, "UserDialogSettings", "LabelRemoteUsername"), Find(top, "UserDialogSettings", "ButtonSave") };
            Assert.Equal("Service directory URI", elements[0].Text);
            for (int i = 1; i < elements.Length; i++)
                Assert.True(elements[i].Top >= elements[i - 1].Bottom, elements[i].Name + " overlaps " + elements[i - 1].Name);
        }
    }
}
