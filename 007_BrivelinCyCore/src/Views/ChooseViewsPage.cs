using System;
using System.Resources;
using System.Windows.Forms;

using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex;

using UA = A.UA;


namespace Brivelin.CyCore.Views
{
    /// <summary>
    /// allows to choose any number of views in a batch plot run
    /// </summary>
    public class ChooseViewsPage : CyWizardPage
    {
        #region construct / destruct

        /// <summary>
        /// Initializes a new default instance of the ChooseViewsPage class.
        /// </summary>
        public ChooseViewsPage ()
        {
            this.InitializeComponent ();

            // Any change of the selection is reported to the wizard as a page change.
            this.viewSelectionLB.ViewSelectionChanged += OnWizardPageChanged;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed;
        /// otherwise, false.</param>
        protected override void Dispose (bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose ();
                }
            }
            base.Dispose (disposing);
        }

        #endregion construct / destruct



        #region private members

        /// <summary>
        /// Event handler for the InitDialog event. This takes the provided InitDialog event
        /// arguments and does what would typically be done with Windows’ WM_INITDIALOG event.
        /// In the case of this page, the method calls the general wizard page init and
        /// then initializes several properties for this wizard page.
        /// </summary>
        /// <param name="sender">The object which triggered the event.</param>
        /// <param name="e">The CyInitDialogEventArgs instance containing the event data.</param>
        protected override void OnInitDialogPage (object sender, CyInitDialogEventArgs e)
        {
            // Init the current data from the dialog data
            ChooseViewsData viewData = base.Data as ChooseViewsData;
            if (viewData != null)
            {
                // The list box gets the same list object as the data, so selecting views changes
                // the data directly without copying back.
                this.viewSelectionLB.ViewSelection = viewData.ViewSelection;
            }

            // Now initialize the general UI stuff
            base.OnInitDialogPage (sender, e);
        }


        /// <summary>
        /// Updates the dialog data from the wizard page controls, or vice versa.
        /// </summary>
        /// <param name="updateDialogData">Flag which indicates whether the PageWindow's controls
        /// should be updated from the dialog data (<code>false</code>) or vice versa
        /// (<code>true</code>).</param>
        /// <returns>If this method was called while the dialog was already updating its
        /// controls, returns <code>UpdateDialogDataResult.Success_AlreadyInUpdate</code>.
        /// If the dialog data has the wrong type, returns <code>UpdateDialogDataResult.Error_UnknownError
        /// </code>.</returns>
        protected override UpdateDialogDataResult UpdateDialogData (bool updateDialogData)
        {
            // Stops this method from running again inside itself while an update is already in
            // progress.
            if (updatingDialogData)
            {
                return UpdateDialogDataResult.NoOperation;
            }

            // Any other data type is a setup error: it asserts in debug builds and returns an
            // error.
            if (!(base.Data is ChooseViewsData))
            {
                System.Diagnostics.Debug.Assert (false);
                return UpdateDialogDataResult.DataInvalid;
            }

            // Update the dialog data
            updatingDialogData = true;
            UpdateDialogDataResult result = UpdateDialogDataResult.NoOperation;

            // Nothing is copied in either direction, because the list box and the data share one
            // list; only the result code changes.
            if (updateDialogData)
            {
                // Set the data from the dialog
                result = UpdateDialogDataResult.DataValidated;
            }
            else
            {
                // Set the dialog from the data
                result = UpdateDialogDataResult.DialogUpdated;
            }

            // The flag is cleared on every path that set it, because nothing between the two lines
            // can throw.
            updatingDialogData = false;
            return result;
        }

        /// <summary>
        /// select all in the list
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnSelectAllClicked (object sender, EventArgs e)
        {
            this.viewSelectionLB.SelectAll ();
        }

        /// <summary>
        /// select none in the list
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnSelectNoneClicked (object sender, EventArgs e)
        {
            this.viewSelectionLB.SelectNone ();
        }

        /// <summary>
        /// invert selection in the list
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnInvertSelectionClicked (object sender, EventArgs e)
        {
            this.viewSelectionLB.SelectionInvert ();
        }

        /// <summary>
        /// required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;


        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent ()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager (typeof (ChooseViewsPage));
            this.buttonSelectNone = new System.Windows.Forms.Button ();
            this.buttonInvertSelection = new System.Windows.Forms.Button ();
            this.buttonSelectAll = new System.Windows.Forms.Button ();
            this.viewSelectionLB = new ViewSelectionListBox ();
            this.SuspendLayout ();
            // 
            // buttonSelectNone
            // 
            resources.ApplyResources (this.buttonSelectNone, "buttonSelectNone");
            this.buttonSelectNone.Name = "buttonSelectNone";
            this.buttonSelectNone.Click += new System.EventHandler (this.OnSelectNoneClicked);
            // 
            // buttonInvertSelection
            // 
            resources.ApplyResources (this.buttonInvertSelection, "buttonInvertSelection");
            this.buttonInvertSelection.Name = "buttonInvertSelection";
            this.buttonInvertSelection.Click += new System.EventHandler (this.OnInvertSelectionClicked);
            // 
            // buttonSelectAll
            // 
            resources.ApplyResources (this.buttonSelectAll, "buttonSelectAll");
            this.buttonSelectAll.Name = "buttonSelectAll";
            this.buttonSelectAll.Click += new System.EventHandler (this.OnSelectAllClicked);
            // 
            // viewSelectionLB
            // 
            this.viewSelectionLB.CheckOnClick = true;
            this.viewSelectionLB.FormattingEnabled = true;
            resources.ApplyResources (this.viewSelectionLB, "viewSelectionLB");
            this.viewSelectionLB.Name = "viewSelectionLB";
            // 
            // ChooseViewsPage
            // 
            this.Controls.Add (this.viewSelectionLB);
            this.Controls.Add (this.buttonSelectNone);
            this.Controls.Add (this.buttonInvertSelection);
            this.Controls.Add (this.buttonSelectAll);
            resources.ApplyResources (this, "$this");
            this.Name = "ChooseViewsPage";
            this.ResumeLayout (false);
        }

        /// <summary>
        /// select none button
        /// </summary>
        private Button buttonSelectNone;
        /// <summary>
        /// invert selection button
        /// </summary>
        private Button buttonInvertSelection;
        /// <summary>
        /// select all button
        /// </summary>
        private Button buttonSelectAll;
        /// <summary>
        /// the list of possible views
        /// </summary>
        private ViewSelectionListBox viewSelectionLB;

        #endregion private members
    }
}
