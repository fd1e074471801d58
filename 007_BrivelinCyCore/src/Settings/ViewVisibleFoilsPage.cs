/*
 * Edits foil visibility in a CheckedListBox whose item i stands for entry i of the bound
 * ViewVisibleFoils' FoilNames and FoilVisible arrays. UpdateDialogData(false) adds one item per
 * foil, using its visibility as the check state. UpdateDialogData(true) writes each item's check
 * back into FoilVisible in place. The buttons and the ItemCheck handler set _notifyChange while
 * they change items, so the ItemCheck events raised by their own SetItemChecked calls are ignored,
 * and then they raise one page-changed notification.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.Misc;

using Brivelin.PrilaZo;
using Brivelin.CyGUI.Base;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Dialog page to edit view visible foils.
    /// </summary>
    public class ViewVisibleFoilsPage : Brivelin.CyGUI.Base.CyUserDialogPage
    {
        private System.ComponentModel.IContainer components;
        private UltraGroupBox _ultraGroupBoxFoils;
        private UltraButton _ultraButtonCheckNone;
        private UltraButton _ultraButtonInvert;
        private CheckedListBox _checkedListBoxFoils;
        private UltraButton _ultraButtonCheckAll;

        /// <summary>
        /// When this is true, the ItemCheck handler returns at once.
        /// </summary>
        private bool _notifyChange;

        /// <summary>
        /// Default constructor.
        /// </summary>
        public ViewVisibleFoilsPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Check all
        /// </summary>
        private void OnCheckAll_Clicked(object sender, EventArgs args)
        {
            // Without the flag, every SetItemChecked would re-enter the ItemCheck handler; instead
            // only one change notification follows the loop.
            _notifyChange = true;
            for (int i = 0; i < _checkedListBoxFoils.Items.Count; i++)
            {
                _checkedListBoxFoils.SetItemChecked(i, true);
            }
            _notifyChange = false;
            this.OnDialogPageChanged(this, null);
        }

        /// <summary>
        /// Check none.
        /// </summary>
        private void OnCheckNone_Clicked(object sender, EventArgs args)
        {
            _notifyChange = true;
            for (int i = 0; i < _checkedListBoxFoils.Items.Count; i++)
            {
                _checkedListBoxFoils.SetItemChecked(i, false);
            }
            _notifyChange = false;
            this.OnDialogPageChanged(this, null);
        }

        /// <summary>
        /// On Invert Clicked.
        /// </summary>
        private void OnInvert_Clicked(object sender, EventArgs args)
        {
            // Each item is flipped on its own, so [true, false, true] becomes [false, true,
            // false].
            _notifyChange = true;
            for (int i = 0; i < _checkedListBoxFoils.Items.Count; i++)
            {
                if (_checkedListBoxFoils.GetItemChecked(i))
                {
                    _checkedListBoxFoils.SetItemChecked(i, false);
                }
                else
                {
                    _checkedListBoxFoils.SetItemChecked(i, true);
                }
            }
            _notifyChange = false;
            this.OnDialogPageChanged(this, null);
        }

        /// <summary>
        /// Check box was clicked.
        /// </summary>
        private void OnCheckedListBoxIndexChanged(object sender, ItemCheckEventArgs args)
        {
            // ItemCheck fires before the state changes. The handler applies args.NewValue itself
            // under the flag, so the nested ItemCheck is ignored, and then it notifies the dialog.
            if (_notifyChange)
                return;
            _notifyChange = true;
            _checkedListBoxFoils.SetItemChecked(args.Index, (args.NewValue == CheckState.Checked));
            _notifyChange = false;
            this.OnDialogPageChanged(this, null);
        }

        /// <summary>
        /// Updates dialog data.
        /// </summary>
        protected override Brivelin.CyGUI.Base.UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            // The data check below runs before this flag is set, so a DataInvalid return leaves
            // the flag untouched.
            if (updatingDialogData)
            {
                return UpdateDialogDataResult.NoOperation;
            }

            ViewVisibleFoils data = this.Data as ViewVisibleFoils;
            if (data == null)
            {
                return UpdateDialogDataResult.DataInvalid;
            }

            updatingDialogData = true;
            
            UpdateDialogDataResult result;
            if (!updateDialogData)
            {
                _notifyChange = true;
                for (int i = 0; i < data.FoilNames.Length; i++)
                {
                    // Items are appended in array order without clearing the list, so item i
                    // matches FoilNames[i]. The ViewVisibleFoils constructor keeps both arrays the
                    // same length.
                    _checkedListBoxFoils.Items.Add(data.FoilNames[i], data.FoilVisible[i]);
                }
                _notifyChange = false;
                result = UpdateDialogDataResult.DialogUpdated;
            }
            else
            {
                for (int i = 0; i < _checkedListBoxFoils.Items.Count; i++)
                {
                    // FoilVisible returns the data's own array, so this loop changes the bound
                    // object directly; the list must hold no more items than the array.
                    data.FoilVisible[i] = _checkedListBoxFoils.GetItemChecked(i);
                }

                result = UpdateDialogDataResult.DataValidated;
            }

            updatingDialogData = false;
            return result;
        }

        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ViewVisibleFoilsPage));
            this._ultraGroupBoxFoils = new Infragistics.Win.Misc.UltraGroupBox();
            this._checkedListBoxFoils = new System.Windows.Forms.CheckedListBox();
            this._ultraButtonCheckNone = new Infragistics.Win.Misc.UltraButton();
            this._ultraButtonInvert = new Infragistics.Win.Misc.UltraButton();
            this._ultraButtonCheckAll = new Infragistics.Win.Misc.UltraButton();
            ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBoxFoils)).BeginInit();
            this._ultraGroupBoxFoils.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraGroupBoxFoils
            // 
            this._ultraGroupBoxFoils.Controls.Add(this._checkedListBoxFoils);
            this._ultraGroupBoxFoils.Controls.Add(this._ultraButtonCheckNone);
            this._ultraGroupBoxFoils.Controls.Add(this._ultraButtonInvert);
            this._ultraGroupBoxFoils.Controls.Add(this._ultraButtonCheckAll);
            resources.ApplyResources(this._ultraGroupBoxFoils, "ultraGroupBoxFoils");
            this._ultraGroupBoxFoils.Name = "ultraGroupBoxFoils";
            // 
            // checkedListBoxFoils
            // 
            this._checkedListBoxFoils.CheckOnClick = true;
            resources.ApplyResources(this._checkedListBoxFoils, "checkedListBoxFoils");
            this._checkedListBoxFoils.Name = "checkedListBoxFoils";
            this._checkedListBoxFoils.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.OnCheckedListBoxIndexChanged);
            // 
            // ultraButtonCheckNone
            // 
            this._ultraButtonCheckNone.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton;
            resources.ApplyResources(this._ultraButtonCheckNone, "ultraButtonCheckNone");
            this._ultraButtonCheckNone.Name = "ultraButtonCheckNone";
            this._ultraButtonCheckNone.Click += new System.EventHandler(this.OnCheckNone_Clicked);
            // 
            // ultraButtonInvert
            // 
            this._ultraButtonInvert.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton;
            resources.ApplyResources(this._ultraButtonInvert, "ultraButtonInvert");
            this._ultraButtonInvert.Name = "ultraButtonInvert";
            this._ultraButtonInvert.Click += new System.EventHandler(this.OnInvert_Clicked);
            // 
            // ultraButtonCheckAll
            // 
            this._ultraButtonCheckAll.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Office2003ToolbarButton;
            resources.ApplyResources(this._ultraButtonCheckAll, "ultraButtonCheckAll");
            this._ultraButtonCheckAll.Name = "ultraButtonCheckAll";
            this._ultraButtonCheckAll.Click += new System.EventHandler(this.OnCheckAll_Clicked);
            // 
            // ViewVisibleFoilsPage
            // 
            this.Controls.Add(this._ultraGroupBoxFoils);
            this.Name = "ViewVisibleFoilsPage";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this._ultraGroupBoxFoils)).EndInit();
            this._ultraGroupBoxFoils.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
