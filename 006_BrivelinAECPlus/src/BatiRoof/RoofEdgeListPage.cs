using System;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

namespace Brivelin.AECPlus.BatiRoof
{

	/// <summary>
	/// GUI Page for ReportData objects 
	/// </summary>
	/// <remarks>
	/// this is a dialogpage with a generic GUI to manage ReportData objects
	/// </remarks>
	public class RoofEdgeListPage : CyGUI.Base.CyUserDialogPage
	{
        private UltraButton button1;
        private UltraLabel ultraLabel1;

        private System.ComponentModel.IContainer components;
        
        /// <summary>
        /// The default constructor builds the controls at once.
        /// </summary>
        public RoofEdgeListPage() : this(false)
		{
		}

        /// <summary>
        /// With preInitialize the controls are not built here; size and text come from resources,
        /// and the controls are built later in PostInitialize.
        /// </summary>
        public RoofEdgeListPage(bool preInitialize)
        {
            if (preInitialize)
            {
                this.preInitialized = true;
                System.Resources.ResourceManager rm = new System.Resources.ResourceManager(this.GetType());
                this.preInitSize = (System.Drawing.Size)rm.GetObject("$this.Size");
                this.preInitText = rm.GetString("$this.Text");
            }
            else
            {
                this.InitializeComponent2();
            }
        }
			
        /// <summary> 
        /// Free the child elements that we are managing .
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


        private void InitializeComponent2()
        {
            this.InitializeComponent();
		}

        #region CyUserDialogPage Members

		/// <summary>
		/// evaluates and manages the dialog data object displayed by the dialog page
		/// </summary>
		/// <returns></returns>
		/// <param name="updateDialogData">If true, the UI state will be written into the dialog
		///					data. In case the dialog data was not modified but is in an inconsistent state, 
		///					the values of the dialog data are being used to correct the UI state.</param>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{

			// A call that arrives while an update is already running is cancelled, so the page
			// does not update itself again and again.
			if (this.updatingDialogData)
			{
				return UpdateDialogDataResult.UpdateCanceled;
			}

            // Only RoofEdgeListData is handled here; any other data returns
            // NothingToDo.
            if (!(  this.Data is RoofEdgeListData))
            {
                return UpdateDialogDataResult.NoOperation;
            }

            UpdateDialogDataResult result = UpdateDialogDataResult.UpdateCanceled;
            // No values are exchanged either way; the method only reports Modified when reading
            // from the data and Updated when writing to it.
            if (!updateDialogData)
            {
                // stop infinite loop
                this.updatingDialogData = true;
                result = UpdateDialogDataResult.DataChanged;
            }
            else
            {
                result = UpdateDialogDataResult.DialogUpdated;
            }

            // The flag is always cleared before returning, so the guard holds only within a single
            // call.
            this.updatingDialogData = false;


            return result;
            


		}

        #endregion



		#region windowsFormsDesigner-HandCode
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RoofEdgeListPage));
            this.button1 = new Infragistics.Win.Misc.UltraButton();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
			// 
			// button1
			// 
			resources.ApplyResources(this.button1, "button1");
            this.button1.Name = "button1";
            this.button1.Click += new System.EventHandler(this.OnFileCreate);
			// 
			// ultraLabel1
			// 
			resources.ApplyResources(this.ultraLabel1, "ultraLabel1");
            this.ultraLabel1.Name = "ultraLabel1";
       
			// 
			// RoofEdgeListPage
			// 
            this.Controls.Add(this.ultraLabel1);
            this.Controls.Add(this.button1);
        
			resources.ApplyResources(this, "$this");
            this.Name = "RoofEdgeList";
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
       
            this.ResumeLayout(false);
		}
#endregion

        #region public overrides
        /// <summary>
        /// PostInitialize method
        /// </summary>
        /// <remarks>
        /// Called after constructor call, before PerformDialogDataBindings.
        /// Called at least once per lifetime of this instance.
        /// </remarks>
        public override void PostInitialize()
        {
            base.PostInitialize();
            // Builds the controls here when the constructor deferred it; a page created with the
            // default constructor already has them.
            if (this.button1 == null)
            {
                this.InitializeComponent2();
            }
        }
        #endregion // public overrides

        #region private members

        private void OnDataPageChanged(object sender, EventArgs e)
        {
            this.OnDialogPageChanged( sender, e);

        }
        #endregion

        private void OnFileCreate(object sender, EventArgs e)
        {
            // The button only shows the preview dialog and writes no file.
            RoofEdgeListData data = this.Data as RoofEdgeListData;
            if(data != null)
            {
                bool val = data.CreateRoofEdgeList(true);
            }
        }

	}
}
