using Brivelin.CyCore.Editing.Wizards;
using Brivelin.CyGUI.Base;
using Xunit;

namespace Brivelin.CyCore.Tests
{
    [Collection("core")]
    public class PropertyPageTests
    {
        public PropertyPageTests(CoreFixture core) { }

        private class ScopePage : ChooseScopePage
        {
            public UpdateDialogDataResult Update(bool fromControls) { return UpdateDialogData(fromControls); }
        }

        private class TypePage : ChooseTypePage
        {
            public UpdateDialogDataResult Update(bool fromControls) { return UpdateDialogData(fromControls); }
        }

        [Fact]
        public void WizardPagesReportControlsToDataAsDataValidated()
        {
            using (var scope = new ScopePage())
            using (var type = new TypePage())
            {
                scope.SetDataReference(new ChooseScopeData((Document)null));
                type.SetDataReference(new ChooseTypeData());

                Assert.Equal(UpdateDialogDataResult.DialogUpdated, scope.Update(false));
                Assert.Equal(UpdateDialogDataResult.DataValidated, scope.Update(true));
                Assert.Equal(UpdateDialogDataResult.DialogUpdated, type.Update(false));
                Assert.Equal(UpdateDialogDataResult.DataValidated, type.Update(true));
            }
        }
    }
}
