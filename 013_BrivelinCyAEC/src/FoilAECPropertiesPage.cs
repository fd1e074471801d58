/*
 * Shows a FoilAECProperties object's name and level in two editors and writes edits back to it.
 * The page is built in one of two ways. Either the controls are created at once, or in
 * pre-initialize mode only the page size and title are read from the resources, and the controls
 * are created later in PostInitialize. UpdateDialogData moves the two values in one direction or
 * the other depending on its flag. The inherited updatingDialogData flag stops nested calls from
 * running a second transfer.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;

using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;

using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;

namespace Brivelin.CyAEC
{
	/// <summary>
	/// Summary description for FoilAECPropertiesPage.
	/// </summary>
	public partial class FoilAECPropertiesPage : CyUserDialogPage
	{
        #region FoilAECPropertiesPage - private members

        // Das Fenster
        private UltraGroupBox m_groupBox;
        private UltraTextEditor m_edtName;
        private NumericEditor m_edtLevel;
        private System.Windows.Forms.Label m_captionName;
        private System.Windows.Forms.Label m_captionLevel;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        #endregion

        #region FoilAECPropertiesPage - construction, destruction

		public FoilAECPropertiesPage():
            this( false)
		{
		}

        /// <summary>
        /// With preInitialize true, no controls exist after construction. Only the size and title
        /// are stored in the inherited pre-init fields, and PostInitialize must run before
        /// UpdateDialogData touches the editors.
        /// </summary>
        public FoilAECPropertiesPage(
            bool preInitialize)
        {
            if( preInitialize)
            {
                preInitialized = true;
                System.Resources.ResourceManager resources = 
                    new System.Resources.ResourceManager(typeof(FoilAECPropertiesPage));
                // The "$this" keys are the ones InitializeComponent applies to the page itself, so
                // the deferred size and title match the fully built page.
                preInitSize = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
                preInitText = resources.GetString("$this.Text");
                return;
            }

            InitializeComponent();
        }

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

        #endregion

        #region FoilAECPropertiesPage - Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = 
                new System.ComponentModel.ComponentResourceManager(typeof(FoilAECPropertiesPage));
            this.m_groupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.m_captionName = new System.Windows.Forms.Label();
            this.m_edtLevel = new Brivelin.CyGUI.Controls.NumericEditor();
            this.m_captionLevel = new System.Windows.Forms.Label();
            this.m_edtName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            ((System.ComponentModel.ISupportInitialize)(this.m_groupBox)).BeginInit();
            this.m_groupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_edtLevel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_edtName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // m_groupBox
            // 
            this.m_groupBox.Controls.Add(this.m_captionName);
            this.m_groupBox.Controls.Add(this.m_edtLevel);
            this.m_groupBox.Controls.Add(this.m_captionLevel);
            this.m_groupBox.Controls.Add(this.m_edtName);
            resources.ApplyResources(this.m_groupBox, "m_groupBox");
            this.m_groupBox.Name = "m_groupBox";
            // 
            // m_captionName
            // 
            resources.ApplyResources(this.m_captionName, "m_captionName");
            this.m_captionName.Name = "m_captionName";
            // 
            // m_edtLevel
            // 
            this.m_edtLevel.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.m_edtLevel, "m_edtLevel");
            this.m_edtLevel.MaxValue = 10000;
            this.m_edtLevel.MinValue = -10000;
            this.m_edtLevel.Name = "m_edtLevel";
            this.m_edtLevel.Value = 1;
            this.m_edtLevel.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // m_captionLevel
            // 
            resources.ApplyResources(this.m_captionLevel, "m_captionLevel");
            this.m_captionLevel.Name = "m_captionLevel";
            // 
            // m_edtName
            // 
            resources.ApplyResources(this.m_edtName, "m_edtName");
            this.m_edtName.Name = "m_edtName";
            // 
            // FoilAECPropertiesPage
            // 
            this.Controls.Add(this.m_groupBox);
            this.Name = "FoilAECPropertiesPage";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this.m_groupBox)).EndInit();
            this.m_groupBox.ResumeLayout(false);
            this.m_groupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_edtLevel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_edtName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

		}

        #endregion

        #region FoilAECPropertiesPage - overrides from CyDialogPage

        /// <summary>
        /// Passing true copies the editors into the data and returns DataChanged, while false loads
        /// the data into the editors and returns DataInitialized. A nested call returns NoData, and
        /// data that is not a FoilAECProperties returns DataNotValid.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData( bool updateDialogData)
        {
            // Reentry guarding, if OnItemChanged is called from 
            // TransferProperiesToNode, avoid a loop ...
            if( updatingDialogData)
                return UpdateDialogDataResult.NoData;

            // If there aren't any objects to update, exit
            FoilAECProperties props = Data as FoilAECProperties;
            if( props == null)
                return UpdateDialogDataResult.DataNotValid;

            // Start updating, avoid reentry ...
            updatingDialogData = true;

            // The flag is already set here, so any callback raised by writing the editors below
            // returns NoData instead of starting a second transfer.
            UpdateDialogDataResult retResult;
            if( updateDialogData)
            {
                props.ObjectName        = m_edtName.Text;
                // The editor limits the value to the range -10000 to 10000, the limits set in
                // InitializeComponent, so Level only receives values in that range from here.
                props.Level             = m_edtLevel.Value;
                retResult = UpdateDialogDataResult.DataChanged;
            }
            else
            {
                retResult = UpdateDialogDataResult.DataInitialized;
                m_edtName.Text      = props.ObjectName;
                m_edtLevel.Value    = props.Level;
            }

            // End updating
            updatingDialogData = false;

            return retResult;
        }

        #endregion

        #region FoilAECPropertiesPage - other overrides

        /// <summary>
        /// The base PostInitialize runs first, and then the controls are created, which completes
        /// the construction deferred by the preInitialize constructor.
        /// </summary>
        public override void PostInitialize()
        {
            base.PostInitialize ();

            InitializeComponent();
        }

        #endregion
    }
}
