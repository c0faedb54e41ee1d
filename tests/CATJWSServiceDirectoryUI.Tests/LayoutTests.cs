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
        [Fact]
        public void DialogElementsStandOneUnderTheOther()
        {
            CATSession.setCurrentSession(new CATSession(new CATEnvironment((string)null)));
            ServiceDirectoryController top = new ServiceDirectoryController(null, "ServiceDirectory");
            top._tabPage = new CATTabPage(top, "TabPage");
            ServiceDirectorySettings settings = new ServiceDirectorySettings(top._tabPage, "UserDialogSettings");
            CATDialog[] elements = { new CATLabel(settings, "PublishUriLabel"), settings._textFieldPublishUri = new CATTextField(settings, "PublishUri"),
                new CATButton(settings, "Save"), settings._labelFeedback = new CATLabel(settings, "Feedback") };
            top.getControl().CreateControl();
            top.getControl().PerformLayout();

            for (int i = 1; i < elements.Length; i++)
                Assert.True(elements[i].getControl().Top >= elements[i - 1].getControl().Bottom, elements[i].getName() + " overlaps " + elements[i - 1].getName());
        }
    }
}
