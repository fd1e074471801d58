/*
 * Shows the material database in a tabbed dialog with two AECMaterialDataBaseControl views: the
 * field-train tab shows only the first child of the database root, and the machine-train tab shows
 * the whole root with ShowAdmin on. A material copied in the machine-train view is handed to the
 * field-train view as its CopyMaterial. Closing with OK validates the shared
 * AECManager.MaterialDatabase and writes it, or keeps the dialog open if validation fails.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.CyAEC;
using Infragistics.Win;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinTabControl;

namespace Brivelin.CyAEC.Materials
{
	/// <summary>
	/// Dialog to edit a AEC material database.
	/// </summary>
	public class EditMaterialDatabaseDialog : CyDialog
	{
		private System.ComponentModel.IContainer components;
		private UltraTabControl mTabControl;
		private UltraTabSharedControlsPage mTabSharedControlsPage;
		private UltraTabPageControl mChildTabPageFieldTrain;
		private UltraTabPageControl mChildTabPageMachineTrain;
		private AECMaterialDataBaseControl mFieldTrainMaterialControl;
		private AECMaterialDataBaseControl mMachineTrainMaterialControl;


		public EditMaterialDatabaseDialog()
		{
			InitializeComponent();
			// Must follow InitializeComponent, which creates the two controls this fills.
			InitGUI();

			// Overrides the false values that InitializeComponent assigns.
			this.mFieldTrainMaterialControl.AllowMaterialCopyCommand = true;
			this.mMachineTrainMaterialControl.AllowMaterialCopyCommand = true;

			this.mMachineTrainMaterialControl.OnCopyMaterialCreated += new EventHandler<AECMaterialEventArgs>(CopyMaterialEventHandler);
		}

		private void CopyMaterialEventHandler(object sender, AECMaterialEventArgs aec_material_event_args)
		{
			if (aec_material_event_args != null)
			{
				// Null arguments are ignored.
				this.mFieldTrainMaterialControl.CopyMaterial = aec_material_event_args.AECMaterialObj;
			}
		}

		private void InitGUI()
		{
			// Needs the root to have at least one child, or indexing Children[0] fails.
			this.mFieldTrainMaterialControl.InitializeTree(AECManager.MaterialDatabase.Root.Children[0], true);
			this.mMachineTrainMaterialControl.InitializeTree(AECManager.MaterialDatabase.Root, false);
		}

		protected override void OnFinishingDialog(object sender, CyFinishDialogEventArgs e)
		{
			// Any result other than OK closes without validating or saving.
			if (e.Result != DialogResult.OK)
				return;

			if (!AECManager.MaterialDatabase.UserValidation(true))
			{
				// Cancelling keeps the dialog open and skips the write below.
				e.Cancel = true;
				return;
			}

			AECManager.MaterialDatabase.WriteDatabase();
		}

		#region Components

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditMaterialDatabaseDialog));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            mChildTabPageFieldTrain = new UltraTabPageControl();
            mFieldTrainMaterialControl = new AECMaterialDataBaseControl();
            mChildTabPageMachineTrain = new UltraTabPageControl();
            mMachineTrainMaterialControl = new AECMaterialDataBaseControl();
            mTabControl = new UltraTabControl();
            mTabSharedControlsPage = new UltraTabSharedControlsPage();
            mChildTabPageFieldTrain.SuspendLayout();
            mChildTabPageMachineTrain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(mTabControl)).BeginInit();
            mTabControl.SuspendLayout();
            SuspendLayout();
            // 
            // mChildTabPageFieldTrain
            // 
            mChildTabPageFieldTrain.Controls.Add(mFieldTrainMaterialControl);
            resources.ApplyResources(mChildTabPageFieldTrain, "mChildTabPageFieldTrain");
            mChildTabPageFieldTrain.Name = "mChildTabPageFieldTrain";
            // 
            // mFieldTrainMaterialControl
            // 
            mFieldTrainMaterialControl.AllowMaterialCopyCommand = false;
            mFieldTrainMaterialControl.CopyMaterial = null;
            resources.ApplyResources(mFieldTrainMaterialControl, "mFieldTrainMaterialControl");
            mFieldTrainMaterialControl.Name = "mFieldTrainMaterialControl";
            mFieldTrainMaterialControl.ShowAdmin = false;
            // 
            // mChildTabPageMachineTrain
            // 
            mChildTabPageMachineTrain.Controls.Add(mMachineTrainMaterialControl);
            resources.ApplyResources(mChildTabPageMachineTrain, "mChildTabPageMachineTrain");
            mChildTabPageMachineTrain.Name = "mChildTabPageMachineTrain";
            // 
            // mMachineTrainMaterialControl
            // 
            mMachineTrainMaterialControl.AllowMaterialCopyCommand = false;
            mMachineTrainMaterialControl.CopyMaterial = null;
            resources.ApplyResources(mMachineTrainMaterialControl, "mMachineTrainMaterialControl");
            mMachineTrainMaterialControl.Name = "mMachineTrainMaterialControl";
            mMachineTrainMaterialControl.ShowAdmin = true;
            // 
            // mTabControl
            // 
            appearance1.BackColor = System.Drawing.Color.Azure;
            appearance1.BackColor2 = System.Drawing.Color.Azure;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "FontData|";
            mTabControl.ActiveTabAppearance = appearance1;
            appearance2.BackColor = System.Drawing.Color.Azure;
            appearance2.BackColor2 = System.Drawing.Color.Azure;
            appearance2.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "FontData|";
            mTabControl.Appearance = appearance2;
            appearance3.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "FontData|";
            mTabControl.ClientAreaAppearance = appearance3;
            mTabControl.Controls.Add(mTabSharedControlsPage);
            mTabControl.Controls.Add(mChildTabPageFieldTrain);
            mTabControl.Controls.Add(mChildTabPageMachineTrain);
            resources.ApplyResources(mTabControl, "mTabControl");
            mTabControl.Name = "mTabControl";
            mTabControl.SharedControlsPage = mTabSharedControlsPage;
            ultraTab1.TabPage = mChildTabPageFieldTrain;
            resources.ApplyResources(ultraTab1, "ultraTab1");
            ultraTab1.ForceApplyResources = "";
            ultraTab2.TabPage = mChildTabPageMachineTrain;
            resources.ApplyResources(ultraTab2, "ultraTab2");
            ultraTab2.ForceApplyResources = "";
            mTabControl.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2});
            // 
            // mTabSharedControlsPage
            // 
            resources.ApplyResources(mTabSharedControlsPage, "mTabSharedControlsPage");
            mTabSharedControlsPage.Name = "mTabSharedControlsPage";
            // 
            // EditMaterialDatabaseDialog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            Controls.Add(mTabControl);
            Name = "EditMaterialDatabaseDialog";
            mChildTabPageFieldTrain.ResumeLayout(false);
            mChildTabPageMachineTrain.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(mTabControl)).EndInit();
            mTabControl.ResumeLayout(false);
            ResumeLayout(false);

		}
		#endregion
	}
}
