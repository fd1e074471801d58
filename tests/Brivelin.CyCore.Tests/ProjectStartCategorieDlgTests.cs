/*
 * Checks that when a new document is created with a plug-in start category registered, clicking OK
 * in the category dialog raises that category's event once.
 */
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using Brivelin.CyCore.PlugIn;
using Brivelin.CyCore.Views;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class ProjectStartCategorieDlgTests
    {
        private readonly CoreFixture core;

        public ProjectStartCategorieDlgTests(CoreFixture core)
        {
            this.core = core;
        }

        /// <summary>A new document with a plug-in's start category: OK in the category dialog starts that category.</summary>
        [Fact]
        public void OkInTheCategoryDialogStartsTheChosenCategory()
        {
            var started = new List<ProjectStartCategorieEventArgs>();
            var cat = new ProjectStartCategorie("Plan", 50, true);
            cat.projectStartCategorieEventHandler += e => started.Add(e);
            new DalraVelHost().AddProjectStartCategorie(cat);
            // The category list is a private static field of DocumentManager, read by reflection
            // so the test can remove its category again in finally.
            var categories = (List<ProjectStartCategorie>)typeof(DocumentManager)
                .GetField("projCreationCategories", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
            core.Boxes.Spare = f => f is ProjectStartCategorieDlg;
            // NewDocument blocks in the modal dialog; the dialog's message loop still runs this
            // Windows Forms timer, which clicks OK every 100 ms once the dialog is visible.
            var clicker = new Timer { Interval = 100 };
            clicker.Tick += delegate
            {
                foreach (Form form in System.Windows.Forms.Application.OpenForms)
                    if (form is ProjectStartCategorieDlg && form.Visible)
                    {
                        ((Button)form.Controls.Find("buttonOk", true)[0]).PerformClick();
                        break;
                    }
            };
            int before = Application.DocList.Count;
            try
            {
                clicker.Start();
                Application.DocManager.NewDocument();
            }
            finally
            {
                clicker.Dispose();
                core.Boxes.Spare = null;
                categories.Remove(cat);
                // Any document the call opened is closed, so later tests start with the same
                // document list.
                if (Application.DocList.Count > before)
                    Application.DocManager.CloseDocument(null, (Document)Application.DocList[Application.DocList.Count - 1]);
            }

            Assert.Single(started);
        }
    }
}
