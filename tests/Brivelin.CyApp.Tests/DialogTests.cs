/*
 * Drives the page dialogs end to end. Each test sets up state, then clicks a tool inside an
 * app.Drive scope whose callback fills a named control and presses OK. Afterwards it checks that
 * the edit reached the settings or the document. All tests share one AppFixture through the "app"
 * collection, so each one restores or closes what it changed.
 */
using Application = Brivelin.CyCore.Application;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Xunit;

namespace Brivelin.CyApp.Tests
{
    /// <summary>Edits made on a page of the settings and document dialogs, confirmed with OK.</summary>
    [Collection("app")]
    public class DialogTests
    {
        private readonly AppFixture app;

        public DialogTests(AppFixture app)
        {
            this.app = app;
        }

        [Fact]
        public void TheUnitPagesDecimalMarksAreInTheSettingsAfterOK()
        {
            UnitFlags before = Application.Settings.Unit.Flags;
            // Clearing the flag first means the assertion can only pass if OK set it again.
            Application.Settings.Unit.Flags = before & ~UnitFlags.DecimalMarks;
            try
            {
                using (app.Drive<CyPageDialog>(dialog =>
                {
                    AppFixture.Find<CheckBox>(dialog, "useDecimalMarksCheckbox").Checked = true;
                    AppFixture.Find<Button>(dialog, "btnOK").PerformClick();
                }))
                    app.Click(AppFixture.Key(6119));
                Assert.Equal(UnitFlags.DecimalMarks, Application.Settings.Unit.Flags & UnitFlags.DecimalMarks);
            }
            finally
            {
                // Restoring the saved flags in finally leaves the shared settings as they were for
                // later tests, even when the assertion fails.
                Application.Settings.Unit.Flags = before;
            }
        }

        [Fact]
        public void TheOwnerTypedOnTheDocumentPageIsKept()
        {
            Application.DocManager.NewDocument(false, null);
            AppFixture.Pump();
            // The document just created is taken as the last entry of DocList.
            Document doc = (Document)Application.DocList[Application.DocList.Count - 1];

            using (app.Drive<CyPageDialog>(dialog =>
            {
                AppFixture.Find<TextBox>(dialog, "tbDocOwner").Text = "Owner";
                AppFixture.Find<Button>(dialog, "btnOK").PerformClick();
            }))
                app.Click(AppFixture.Key(9290));
            Assert.Equal("Owner", doc.Data.LastEditUser);
            Assert.True(Application.DocManager.CloseDocument(null, doc));
        }
    }
}
