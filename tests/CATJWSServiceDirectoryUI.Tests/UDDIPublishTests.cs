/*
 * Clicks Publish all in the UDDI dialog and expects the feedback label to report where the
 * services went. Both the inquiry URL and the publish URL point at one file URI in the session's
 * settings folder. A registry settings file holding the publisher's user and password is written
 * there before the dialog is built.
 */
using System.Windows.Forms;
using com.quavanex.catjsystem;
using com.quavanex.catjwsnameserver.catjwsuddiui;
using Xunit;

namespace CATJWSServiceDirectoryUI.Tests
{
    [Collection("dialogs")]
    public class UDDIPublishTests
    {
        [Fact]
        public void PublishAllAnswersInTheFeedbackLabel()
        {
            CATSession session = LayoutTests.NewSession();
            string registry = new System.Uri(System.IO.Path.Combine(session.getEnv().getValue("CATUserSettingPath", null), "registry.bin")).AbsoluteUri;
            session.getEnv().setValue("CATUDDIInquiryURL", registry);
            session.getEnv().setValue("CATUDDIPublishURL", registry);
            System.IO.File.WriteAllText(System.IO.Path.Combine(session.getEnv().getValue("CATUserSettingPath", null), "UDDIRegistry.CATSettings"),
                "CATUDDIPublisherUsr=publisher\nCATUDDIPublisherPwd=c2VjcmV0\n");
            UDDI top = new UDDI(null, "UDDI");
            Form form = (Form)top.getControl();
            form.Show();

            ((Button)LayoutTests.Find(top, "UserDialogPublish", "ButtonPublishAll")).PerformClick();
            Assert.StartsWith("Services published in ", LayoutTests.Find(top, "UserDialogPublish", "LabelFeedback").Text);
            form.Close();
        }
    }
}
