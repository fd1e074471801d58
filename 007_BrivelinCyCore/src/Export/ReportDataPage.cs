/*
 * A dialog page that hosts a ReportDataControl and hands it the page's ReportData when the page is
 * initialized. The page itself copies no values, because the control writes into the bound object
 * as the user edits, so UpdateDialogData only checks the data type. Construction can be split in
 * two: with preInitialize, the size and text come from resources first and the controls are built
 * later in PostInitialize.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyGUI.Controls;
using Brivelin.PrilaZo;
using Brivelin.PrilaZo.IO;

namespace Brivelin.CyCore.Export
{
	public class ReportDataPage : CyUserDialogPage
	{
		private ReportDataControl rptDataControl;

		private IContainer components = null;

		public ReportDataPage() : this(false)
		{
		}


		/// <summary>
		/// With preInitialize true, InitializeComponent is not called here. rptDataControl stays
		/// null until PostInitialize runs, so OnInitDialogPage has to come after it.
		/// </summary>
		public ReportDataPage(bool preInitialize)
		{
			if (preInitialize)
			{
				this.preInitialized = true;
				ResourceManager resources = new ResourceManager(typeof(ReportDataPage));
				this.preInitSize = ((System.Drawing.Size)(resources.GetObject("$this.Size")));
				this.preInitText = resources.GetString("$this.Text");
			}
			else
			{
				// Required for Windows Form Designer support
				InitializeComponent();
			}
		}

		#region Dispose
		protected override void Dispose(bool disposing)
		{
			if(disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}
		#endregion

		#region PostInitialize
		public override void PostInitialize()
		{
			base.PostInitialize ();
			InitializeComponent();
		}
		#endregion

		#region Initializing
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ReportDataPage));
			rptDataControl = new ReportDataControl();
			((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// rptDataControl
			// 
			resources.ApplyResources(rptDataControl, "rptDataControl");
			rptDataControl.MinimumSize = new System.Drawing.Size(272, 121);
			rptDataControl.Name = "rptDataControl";
			this.Controls.Add(rptDataControl);
			this.Name = "ReportDataPage";
			resources.ApplyResources(this, "$this");
			((System.ComponentModel.ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion

		#region DialogState Members

		#region UpdateDialogData
		/// <summary>
		/// This method is responsible for updating the referenced DialogData depending on 
		/// the contents of the DialogPage.
		/// </summary>
		/// <returns>The result of the synchronization performed by the CyDialogPage.
		/// </returns>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// Guards against reentry while an update is running. A nested call returns
			// NoOperation.
			if (this.updatingDialogData == true)
				return UpdateDialogDataResult.NoOperation;

			this.updatingDialogData = true;
			
			if (!(Data is ReportData))
			{
				// The flag is cleared on each return path so that later calls are not blocked.
				this.updatingDialogData = false;
				return UpdateDialogDataResult.DataTypeInvalid;
			}

			UpdateDialogDataResult result;
			// No values move in either direction. The result only reports which direction was
			// requested.
			if (updateDialogData)
				result = UpdateDialogDataResult.DataValidated;
			else
				result = UpdateDialogDataResult.DialogUpdated;

			this.updatingDialogData = false;
			return result;
		}
		#endregion

		private void buttonTemplateSearchClicked(object sender, System.EventArgs e)
		{
			CyOpenFileDialog openFileDlg = new CyOpenFileDialog(CyFileType.ReportTemplate, IOManager.IORegistry[CyFileType.ReportTemplate].Loaders);
			string rootPath = IOManager.IORegistry[CyFileType.ReportTemplate].DefaultPaths[0].Path;
			openFileDlg.InitialFolder = new FileSystemFolder(rootPath);
			openFileDlg.InitialFile = (Data as ReportData).TemplateFile;
			System.Windows.Forms.DialogResult result = openFileDlg.ShowDialog(this);
		}
		#endregion

		#region DialogState
		protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
		{
			base.OnInitDialogPage (sender, e);
			// Binds only when the page's data is a ReportData. Otherwise the control holds no data
			// and its handlers do nothing.
			if (Data is ReportData)
				rptDataControl.ReportSettings = Data as ReportData;
		}
		#endregion
	}
}
