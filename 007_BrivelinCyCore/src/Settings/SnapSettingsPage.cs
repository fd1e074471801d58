using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore.Collections;

namespace Brivelin.CyCore.Settings
{
    /// <summary>
    /// Snap settings dialog page.
    /// </summary>
    public partial class SnapSettingsPage : CyUserDialogPage
    {
        #region Methods

        /// <summary>
        /// Creates the page and initializes it completely.
        /// </summary>
        public SnapSettingsPage()
            : this(false)
        { }

        /// <summary>
        /// Creates the page, optionally pre-initialized with size and text
        /// taken from the resources only.
        /// </summary>        
        public SnapSettingsPage(bool preInitialize) : base()
        {
            // A pre-initialized page only loads its size and text from resources; PostInitialize
            // runs only on the other path.
            if (preInitialize)
            {
                preInitialized = true;

                System.ComponentModel.ComponentResourceManager resources =
                    new System.ComponentModel.ComponentResourceManager(
                        typeof(SnapSettingsPage));

                preInitSize = (Size)resources.GetObject(
                    "preInitSize");

                preInitText = resources.GetString(
                    "preInitText");
            }
            else
            {
                PostInitialize();
            }
        }

        /// <summary>
        /// Overridden 
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            
            base.Dispose(disposing);
        }
        #endregion

        #region Event handling
        /// <summary>
        /// Checks all categories.
        /// </summary>
        private void selectAllButton_Click(object sender, EventArgs e)
        {
            categoriesTree.CheckAll(true);
        }

        private void deselectAllButton_Click(object sender, EventArgs e)
        {
            categoriesTree.CheckAll(false);
        }

        private void invertSelButton_Click(object sender, EventArgs e)
        {
            categoriesTree.InvertAll();
        }
        #endregion

        #region Base class overrides
        /// <summary>
        /// Builds the controls of a pre-initialized page when it is first shown.
        /// </summary>
        public override void PostInitialize()
        {
            base.PostInitialize();
            InitializeComponent();
        }

        /// <summary>
        /// Initializes the dialog page.
        /// </summary>
        /// <param name="sender">Sender object</param>
        /// <param name="e">Event arguments</param>
        protected override void OnInitDialogPage(
            object sender,
            CyInitDialogEventArgs e)
        {
            SnapSettings data = Data as SnapSettings;

            if (data != null)
            {
                // The tree is bound to the settings' own TypeList, so checking items changes that
                // list directly rather than through UpdateDialogData.
                categoriesTree.Initialize(data.SnapableObjects);
            }

            base.OnInitDialogPage(sender, e);
        }

        /// <summary>
        /// Transfers values between the dialog data and the controls.
        /// </summary>
        /// <param name="updateDialogData">True to update dialog data,
        /// false otherwise</param>
        /// <returns>Returns <see cref="UpdateDialogDataResult"/> indicating
        /// result.
        /// </returns>
        protected override UpdateDialogDataResult UpdateDialogData(
            bool updateDialogData)
        {
            // This guards against re-entry when setting control values raises change events that
            // call back into this method.
            if (updatingDialogData)
                return UpdateDialogDataResult.NoOperation;

            SnapSettings setting = Data as SnapSettings;
            if (setting == null)
                return UpdateDialogDataResult.DataInvalid;

            updatingDialogData = true;
            UpdateDialogDataResult result;

            if (!updateDialogData)
            {
                this.enabledCheckBox.Checked = setting.Enabled;
                this.snapLinesCheckbox.Checked = setting.SnapLines;
                this.snapPointsCheckbox.Checked = setting.SnapLineEndpoints;
                this.snapHelperCheckbox.Checked = setting.SnapHelperObjects;
                this.snapRadiusEditor.Value = setting.SnapRadius;
                
                result = UpdateDialogDataResult.DialogUpdated;
            }
            else
            {
                setting.Enabled = this.enabledCheckBox.Checked;
                setting.SnapLines = this.snapLinesCheckbox.Checked;
                setting.SnapLineEndpoints = this.snapPointsCheckbox.Checked;
                setting.SnapHelperObjects = this.snapHelperCheckbox.Checked;
                // The SnapRadius setter clamps the editor value to 1..100.
                setting.SnapRadius = (int)snapRadiusEditor.Value;
                
                result = UpdateDialogDataResult.DataValidated;
            }

            // visual feedback
            snapSettingsGroupBox.Enabled = enabledCheckBox.Checked;
            // The group and the radius editor follow the enabled checkbox in both directions of
            // transfer, so the UI reflects the current state.
            snapRadiusEditor.Enabled = enabledCheckBox.Checked;   

            // This flag is reset without try/finally, so an exception above would leave every
            // later call returning Success.
            updatingDialogData = false;
            return result;
        }
        #endregion
    }
}
