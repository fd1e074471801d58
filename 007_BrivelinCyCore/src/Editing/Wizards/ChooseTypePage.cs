/*
 * Lets the user tick object types in a categories tree for a ChooseTypeData. When the page is
 * initialized, the tree is handed the data's own ObjectTypes list; the three buttons then check
 * all, uncheck all or invert the ticks in the tree. UpdateDialogData copies no values in either
 * direction. It only reports DataValidated or DialogUpdated, guarded by updatingDialogData in the
 * same way as the other wizard pages.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.ComponentModel.Design;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.CyCore.Collections;
using Brivelin.CyCore.Settings;

namespace Brivelin.CyCore.Editing.Wizards
{
    /// <summary>
    /// A wizard page for selecting the possible types in from a dropdown.
    /// </summary>
    public class ChooseTypePage : CyWizardPage
    {
        #region Constructors

        /// <summary>
        /// Constructor.
        /// 
        /// Standard call from InitializeComponent.
        /// </summary>
        public ChooseTypePage()
        {
            // Initialize
            InitializeComponent();

            // Hookup events.
            _categoriesTree.TypeListChanged += new EventHandler(OnWizardPageChanged);
        }
        #endregion

        #region Overridden methods

        /// <summary>
        /// Overridden to initialize the gui with data from the dialog data.
        /// </summary>
        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            // A page bound to any other data type skips tree setup but still runs the base
            // initialization.
            ChooseTypeData dlgChooseType = Data as ChooseTypeData;
            // Only if our dialog data is valid.
            if(dlgChooseType != null)
            {
                // The tree receives the very list object that the data exposes, not a copy, since
                // ObjectTypes returns the data's field.
                _categoriesTree.Initialize(dlgChooseType.ObjectTypes);
            }

            // Base initialization runs after the tree is filled, whether or not the data matched.
            base.OnInitDialogPage(sender, e);
        }

        /// <summary>
        /// Overridden to update the gui to reflect the dialog data.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            // We should not update our own inconsistent state here.
            if(updatingDialogData)
                return UpdateDialogDataResult.NoOperation;

            // Only if our dialog data is valid.
            if(!(Data is ChooseTypeData))
                return UpdateDialogDataResult.NoOperation;

            // Nothing between setting and clearing this flag writes to a control, so it only
            // mirrors the pattern of the other pages.
            updatingDialogData = true;

            UpdateDialogDataResult result;
            if(updateDialogData)
            {
                // Writing back reports success without copying anything from the tree.
                result = UpdateDialogDataResult.DataValidated;
            }
            else
            {
                result = UpdateDialogDataResult.DialogUpdated;
            }

            updatingDialogData = false;

            return result;
        }
        #endregion

        #region Private event handlers

        /// <summary>
        /// Ticks every type in the tree.
        /// </summary>
        private void OnSelectAllTypeClicked(object sender, EventArgs e)
        {
            _categoriesTree.CheckAll(true);
        }

        /// <summary>
        /// Unticks every type in the tree.
        /// </summary>
        private void OnDeselectAllTypeClicked(object sender, EventArgs e)
        {
            _categoriesTree.CheckAll(false);
        }

        /// <summary>
        /// Flips the tick of every type.
        /// </summary>
        private void OnInvertAllClicked(object sender, EventArgs e)
        {
            _categoriesTree.InvertAll();
        }
        #endregion

        #region Clean up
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ChooseTypePage));
            this._btnSelNone = new System.Windows.Forms.Button();
            this._btnSelAll = new System.Windows.Forms.Button();
            this._btnSelInvert = new System.Windows.Forms.Button();
            this._categoriesTree = new Brivelin.CyCore.Settings.CategoriesTree();
            ((System.ComponentModel.ISupportInitialize)(this._categoriesTree)).BeginInit();
            this.SuspendLayout();
            // 
            // _btnSelNone
            // 
            resources.ApplyResources(this._btnSelNone, "_btnSelNone");
            this._btnSelNone.Name = "_btnSelNone";
            this._btnSelNone.Click += new System.EventHandler(this.OnDeselectAllTypeClicked);
            // 
            // _btnSelAll
            // 
            resources.ApplyResources(this._btnSelAll, "_btnSelAll");
            this._btnSelAll.Name = "_btnSelAll";
            this._btnSelAll.Click += new System.EventHandler(this.OnSelectAllTypeClicked);
            // 
            // _btnSelInvert
            // 
            resources.ApplyResources(this._btnSelInvert, "_btnSelInvert");
            this._btnSelInvert.Name = "_btnSelInvert";
            this._btnSelInvert.Click += new System.EventHandler(this.OnInvertAllClicked);
            // 
            // _categoriesTree
            // 
            resources.ApplyResources(this._categoriesTree, "_categoriesTree");
            this._categoriesTree.Name = "_categoriesTree";
            // 
            // ChooseTypePage
            // 
            this.Controls.Add(this._btnSelNone);
            this.Controls.Add(this._btnSelAll);
            this.Controls.Add(this._btnSelInvert);
            this.Controls.Add(this._categoriesTree);
            resources.ApplyResources(this, "$this");
            this.Name = "ChooseTypePage";
            ((System.ComponentModel.ISupportInitialize)(this._categoriesTree)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        #region Private fields
        /// <summary>
        /// Never assigned in InitializeComponent, so it stays null and Dispose skips it.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Button _btnSelNone;
        private System.Windows.Forms.Button _btnSelAll;
        private System.Windows.Forms.Button _btnSelInvert;
        private CategoriesTree _categoriesTree;
        #endregion
    }
}
