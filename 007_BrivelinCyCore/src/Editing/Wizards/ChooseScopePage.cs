/*
 * Lets the user choose the scope of a type-and-scope wizard (active foil, all foils or ticked
 * foils) and binds that choice to a ChooseScopeData. UpdateDialogData either writes the option set
 * value into the data or pushes the data's foil selection and scope type into the controls,
 * guarded by updatingDialogData so that control change events raised while it writes cannot
 * re-enter it. When the wizard finishes with OK, the page has the data collect its resulting
 * objects and sets Validated from whether any were found, warning the user when none were. The
 * option set items carry DataValue 0, 1 and 2, which are cast straight to ChooseScopeType, so they
 * must keep the enum's order.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.Windows.Forms;
using System.ComponentModel.Design;
using Brivelin.CyGUI.Base;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Brivelin.PrilaZo;
using Brivelin.CyMath;

namespace Brivelin.CyCore.Editing.Wizards
{
    /// <summary>
    /// A wizard page for selecting the foils that are to be
    /// included in the scope.
    /// </summary>
    public class ChooseScopePage : CyWizardPage
    {
        #region Constructors

        /// <summary>
        /// Constructor.
        /// 
        /// Standard call from InitializeComponent.
        /// </summary>
        public ChooseScopePage()
        {
            // Initialize
            InitializeComponent();

            // Hookup events.
            usopScope.ValueChanged += new EventHandler(OnWizardPageChanged);
            // Both the scope option set and the foil list report their changes through the same
            // base handler, so a new scope or a ticked foil is treated as a change to the page.
            fsLbxFoils.FoilSelectionChanged += new EventHandler(OnWizardPageChanged);
        }
        #endregion

        #region Overridden methods

        /// <summary>
        /// Overridden to update the gui to reflect the dialog data.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            // We should not update our own inconsistent state here.
            if(updatingDialogData)
                return UpdateDialogDataResult.NoOperation;

            // Without a ChooseScopeData behind the page there is nothing to read or fill, so the
            // page and the data are left untouched.
            ChooseScopeData dlgChooseScope = Data as ChooseScopeData;
            if(dlgChooseScope == null)
                return UpdateDialogDataResult.NoOperation;

            // Set before any control is written, because assigning usopScope.Value below can raise
            // ValueChanged; a nested call then stops at the guard above instead of reading a
            // half-updated page.
            updatingDialogData = true;

            UpdateDialogDataResult result;
            if(updateDialogData)
            {
                // The cast relies on the item values matching the enum order; for example, picking
                // the third item gives 2, which is ChosenFoils.
                dlgChooseScope.ScopeType = (ChooseScopeData.ChooseScopeType)usopScope.Value;
                result = UpdateDialogDataResult.DataValidated;
            }
            else
            {
                // The foil list is filled before the scope value is set, so the list already holds
                // the data's foils when the ValueChanged from the next line fires.
                fsLbxFoils.FoilSelection = dlgChooseScope.FoilSelection;
                usopScope.Value = (int)dlgChooseScope.ScopeType;
                result = UpdateDialogDataResult.DialogUpdated;
            }

            // Cleared before the enabled state is computed; that state reads the scope type from
            // the data as it stands after either direction, so the foil list is usable only for
            // ChosenFoils.
            updatingDialogData = false;

            // Change some GUI things depending on the current dialog state.
            fsLbxFoils.Enabled = dlgChooseScope.ScopeType == ChooseScopeData.ChooseScopeType.ChosenFoils;

            return result;
        }

        /// <summary>
        /// Runs for every finish result, but objects are collected only on OK, and the base handler
        /// is always called afterwards.
        /// </summary>
        protected override void OnFinishingDialogPage(object sender, CyFinishDialogEventArgs e)
        {
            // If the dialog result is OK, fill the resulting objects list
            // in the data object.
            if(e.Result == DialogResult.OK)
            {
                ChooseScopeData dlgData = Data as ChooseScopeData;
                if(dlgData != null)
                {
                    // An empty result marks the data as not validated, so the wizard does not
                    // accept the page; a later finish with objects validates it again.
                    dlgData.Validated = dlgData.CollectResultingObjects();
                    // CollectResultingObjects also returns false when the data list holds no
                    // ChooseTypeData, so the same warning appears in that case.
                    if(!dlgData.Validated)
                    {
                        MessageBox.Show(
                            ResourceHelper.GetString("String.CyCore.Editing.Assign.MsgNoObjects"),
                            ParentForm.Text,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning);
                    }
                }
            }

            // Called after collection, so the base handler sees the Validated value just set.
            base.OnFinishingDialogPage(sender, e);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if(disposing)
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ChooseScopePage));
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem3 = new Infragistics.Win.ValueListItem();
            this.label1 = new System.Windows.Forms.Label();
            this.usopScope = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.fsLbxFoils = new Brivelin.CyCore.FoilSelectionListBox();
            ((System.ComponentModel.ISupportInitialize)(this.usopScope)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // usopScope
            // 
            this.usopScope.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            valueListItem1.DataValue = 0;
            resources.ApplyResources(valueListItem1, "valueListItem1");
            valueListItem2.DataValue = 1;
            resources.ApplyResources(valueListItem2, "valueListItem2");
            valueListItem3.DataValue = 2;
            resources.ApplyResources(valueListItem3, "valueListItem3");
            this.usopScope.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2,
            valueListItem3});
            this.usopScope.ItemSpacingVertical = 4;
            resources.ApplyResources(this.usopScope, "usopScope");
            this.usopScope.Name = "usopScope";
            this.usopScope.TextIndentation = 2;
            // 
            // fsLbxFoils
            // 
            this.fsLbxFoils.FormattingEnabled = true;
            resources.ApplyResources(this.fsLbxFoils, "fsLbxFoils");
            this.fsLbxFoils.Name = "fsLbxFoils";
            // 
            // ChooseScopePage
            // 
            this.Controls.Add(this.fsLbxFoils);
            this.Controls.Add(this.usopScope);
            this.Controls.Add(this.label1);
            resources.ApplyResources(this, "$this");
            this.Name = "ChooseScopePage";
            ((System.ComponentModel.ISupportInitialize)(this.usopScope)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        #region Private fields
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label label1;
        private Infragistics.Win.UltraWinEditors.UltraOptionSet usopScope;
        private Brivelin.CyCore.FoilSelectionListBox fsLbxFoils;
        #endregion
    }
}
