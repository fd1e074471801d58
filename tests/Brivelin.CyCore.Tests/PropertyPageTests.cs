/*
 * Checks property pages through small subclasses that expose their protected members: wizard, view
 * point and measuring pages report loading data into controls as DialogUpdated and reading
 * controls back as DataValidated, and the snap page's select-all button checks every type the
 * category dictionary knows.
 */
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Editing.Wizards;
using Brivelin.CyCore.Graphics3D;
using Brivelin.CyCore.Measuring;
using Brivelin.CyCore.Settings;
using Brivelin.CyGUI.Base;
using System;
using System.Reflection;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class PropertyPageTests
    {
        public PropertyPageTests(CoreFixture core) { }

        /// <summary>
        /// These subclasses only widen access to the protected UpdateDialogData so the tests can
        /// call it with either value of its direction flag.
        /// </summary>
        private class ScopePage : ChooseScopePage
        {
            public UpdateDialogDataResult Update(bool fromControls) { return UpdateDialogData(fromControls); }
        }

        private class TypePage : ChooseTypePage
        {
            public UpdateDialogDataResult Update(bool fromControls) { return UpdateDialogData(fromControls); }
        }

        private class ViewPointPage : ViewPointPropertiesPage
        {
            public UpdateDialogDataResult Update(bool fromControls) { return UpdateDialogData(fromControls); }
        }

        private class MeasuringPage : MeasuringPropertyPage
        {
            public UpdateDialogDataResult Update(bool fromControls) { return UpdateDialogData(fromControls); }
        }

        private class SnapPage : SnapSettingsPage
        {
            /// <summary>
            /// Calls the page's init handler directly with null event data, since the page is never
            /// shown.
            /// </summary>
            public void Init() { OnInitDialogPage(this, null); }
        }

        [Fact]
        public void WizardPagesReportControlsToDataAsDataValidated()
        {
            using (var scope = new ScopePage())
            using (var type = new TypePage())
            {
                // The scope data is made with no document; the cast selects the Document
                // constructor overload for the null.
                scope.SetDataReference(new ChooseScopeData((Document)null));
                type.SetDataReference(new ChooseTypeData());

                Assert.Equal(UpdateDialogDataResult.DialogUpdated, scope.Update(false));
                Assert.Equal(UpdateDialogDataResult.DataValidated, scope.Update(true));
                Assert.Equal(UpdateDialogDataResult.DialogUpdated, type.Update(false));
                Assert.Equal(UpdateDialogDataResult.DataValidated, type.Update(true));
            }
        }

        [Fact]
        public void ViewPointPageReportsControlsToDataAsDataValidated()
        {
            var data = new ViewPointProperties();
            data.ObjectName = "North";
            using (var page = new ViewPointPage())
            {
                page.SetDataReference(data);
                Assert.Equal(UpdateDialogDataResult.DialogUpdated, page.Update(false));
                Assert.Equal(UpdateDialogDataResult.DataValidated, page.Update(true));
            }
        }

        [Fact]
        public void MeasuringPageReportsALoadAsDialogUpdated()
        {
            using (var page = new MeasuringPage())
            {
                page.SetDataReference(new MeasuringProperties());
                Assert.Equal(UpdateDialogDataResult.DialogUpdated, page.Update(false));
            }
        }

        [Fact]
        public void SnapPageSelectAllChecksEveryType()
        {
            var all = new TypeList();
            // The expected count is every type the category dictionary puts into a type list.
            Application.CategoryDict.FillTypeList(all);
            var data = new SnapSettings();
            using (var page = new SnapPage())
            {
                page.SetDataReference(data);
                page.Init();
                var button = page.Controls.Find("selectAllButton", true)[0];
                // OnClick is invoked by reflection because PerformClick does nothing on a button
                // that is not visible, and this page is never shown.
                typeof(System.Windows.Forms.Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(button, new object[] { EventArgs.Empty });
            }
            // Checked after the page is disposed; the data object it was given must now hold one
            // snappable entry per type.
            Assert.Equal(all.Count, data.SnapableObjects.Count);
        }
    }
}
