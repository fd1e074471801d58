/*
 * A settings page that shows a DiverseSettings object as two check boxes and can rebuild the
 * ground plan of the active story. UpdateDialogData copies values in either direction between the
 * bound object and the controls, with the clipping box inverted. It also records the clipping
 * value it loaded. When the dialog closes with OK, OnFinishedDialogPage uses that recorded value
 * to decide whether to recalculate. The Now button recalculates at once.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.CyAEC.Model;
using Brivelin.CyCore;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Settings
{
	/// <summary>
	/// Summary description for DiverseSettingsPage.
	/// </summary>
	public class DiverseSettingsPage : CyUserDialogPage
	{   
		#region Data Exchange
		/// <summary>
		/// This is the clipping value as loaded into the controls. OnFinishedDialogPage
		/// recalculates only when it is false, and BtNow_Click sets it to true after its own
		/// recalculation.
		/// </summary>
		bool	oldAutoWallClipping;

		/// <summary>
		/// With false, the controls are filled from the object; with true, the controls are written
		/// back to it. The result says which of the two happened.
		/// </summary>
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{   
			try
			{	
				// Vermeiden doppelten Datenaustauschs
				if(this.updatingDialogData == true)
				{   
				 return(UpdateDialogDataResult.Ok);
				}
				
				DiverseSettings settings = this.Data as DiverseSettings;
				
				if(settings == null)
				{
					return(UpdateDialogDataResult.Error);
				}
				this.updatingDialogData = true;

				UpdateDialogDataResult	result;
			
				if(updateDialogData == false)
				{   
					// Object -> Controls
					
					this.oldAutoWallClipping = settings.AutoWallClipping;
					this.UcLinie.Checked	  = settings.Wallaxisshow;
					// A checked box means automatic clipping is off, so AutoWallClipping true
					// shows an unchecked box. The controls-to-object branch inverts it back.
					this.AutoGrundrissUpdate.Checked = !settings.AutoWallClipping;

					result = UpdateDialogDataResult.ObjectToControls;
				}
				else
				{   // Controls -> Object
					
					settings.Wallaxisshow = this.UcLinie.Checked;
					settings.AutoWallClipping = !this.AutoGrundrissUpdate.Checked;

					result = UpdateDialogDataResult.ControlsToObject;
				}
				this.updatingDialogData = false;
				
				// Wurde gelesen oder geschrieben?
				return(result);
			}
			catch(Exception Exception)
			{
				CyUtil.Logging.Log(this, Exception.StackTrace, LoggingType.Error);
				
				return(UpdateDialogDataResult.Ok);
			}
		}
		#endregion
		
		#region Event Processing
		protected override void OnFinishedDialogPage(object sender, CyFinishDialogEventArgs e)
		{
			try
			{
				DiverseSettings	settings = this.Data	as DiverseSettings;
				
				// Base-Event-Handling aufrufen
				base.OnFinishedDialogPage(sender, e);

				//Bestaetigt?
				if(e.Result == DialogResult.OK)
				{
					//Wenn sich etwas geaendert hat, dann alles neu aufbauen.
					if ((settings != null) && (!oldAutoWallClipping))
					{
						// This runs only when the global setting allows automatic clipping. The
						// flag is forced to true for MeCalculateGroundPlan and then set to the
						// value held by the edited settings.
						if (AECManager.Settings.Diverse.AutoWallClipping)
						{
							bool tmpAutowallclipping = settings.AutoWallClipping;

							AECManager.Settings.Diverse.AutoWallClipping = true;

							BStory Story = Brivelin.CyAEC.AECManager.GetStoryFromFoil(CyCore.Application.ActiveDocument, CyCore.Application.ActiveFoil);
							if (Story != null)
							{
								AECManager.MeCalculateGroundPlan(Story, true, null);
							}

							AECManager.Settings.Diverse.AutoWallClipping = tmpAutowallclipping;
						}
					}
				}
			}
			
			catch(Exception Exception)
			{
				CyUtil.Logging.Log(this, Exception.StackTrace, LoggingType.Error);
			}
		}
		#endregion

		#region Eigene Codes
		private void BtNow_Click(object sender, EventArgs e)
		{
			bool	bDisabledAllViewMans = false;
			
			// The view managers are disabled first so the document does not redraw during the
			// rebuild. The finally block re-enables them only if that call returned true.
			try
			{
				// disable Anzeige updates
				bDisabledAllViewMans = CyCore.Application.ActiveDocument.DisableAllViewMans(ViewManEnableToggleFlags.None);
	
				DiverseSettings	settings = this.Data as DiverseSettings;

				if(settings == null)
				{
					return;
				}
				
				// The check box states are pushed into the settings first, so the global flag
				// restored after the rebuild matches what the user ticked.
				this.UpdateDialogData(true);

				// This marks the recalculation as done, so closing the dialog with OK does not run
				// it again.
				this.oldAutoWallClipping = true;
					bool tmpAutowallclipping = settings.AutoWallClipping;

					AECManager.Settings.Diverse.AutoWallClipping = true;

					BStory Story = Brivelin.CyAEC.AECManager.GetStoryFromFoil(CyCore.Application.ActiveDocument, CyCore.Application.ActiveFoil);
					if (Story != null)
					{
						AECManager.MeCalculateGroundPlan(Story, true, null);
					}

					AECManager.Settings.Diverse.AutoWallClipping = tmpAutowallclipping;

				return;
			}
			
			catch
			{
				return;
			}
			
			finally
			{
				if(bDisabledAllViewMans)
				{ 
					CyCore.Application.ActiveDocument.EnableAllViewMans(true);
				}
			}
		}
		#endregion

		#region Component Designer generated code
		private IContainer	components;
		private GroupBox	UcGroup;
		private CheckBox	UcLinie;
		private GroupBox	GroupBox2;
		private CheckBox	AutoGrundrissUpdate;
		private Button		BtNow;

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if(disposing)
			{
			    if (components != null)
			    {
			        components.Dispose();
			    }
			}
			
			base.Dispose( disposing );
		}
		
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager	resources = new ComponentResourceManager(typeof(DiverseSettingsPage));
			this.UcGroup = new GroupBox();
			this.UcLinie = new CheckBox();
			this.GroupBox2 = new GroupBox();
			this.BtNow = new Button();
			this.AutoGrundrissUpdate = new CheckBox();
			this.UcGroup.SuspendLayout();
			this.GroupBox2.SuspendLayout();
			((ISupportInitialize)(this)).BeginInit();
			this.SuspendLayout();
			// 
			// UcGroup
			// 
			resources.ApplyResources(this.UcGroup, "UcGroup");
			this.UcGroup.Controls.Add(this.UcLinie);
			this.UcGroup.Name = "UcGroup";
			this.UcGroup.TabStop = false;
			// 
			// UcLinie
			// 
			resources.ApplyResources(this.UcLinie, "UcLinie");
			this.UcLinie.Name = "UcLinie";
			this.UcLinie.UseVisualStyleBackColor = true;
			// 
			// GroupBox2
			// 
			this.GroupBox2.Controls.Add(this.BtNow);
			this.GroupBox2.Controls.Add(this.AutoGrundrissUpdate);
			resources.ApplyResources(this.GroupBox2, "GroupBox2");
			this.GroupBox2.Name = "GroupBox2";
			this.GroupBox2.TabStop = false;
			// 
			// BtNow
			// 
			resources.ApplyResources(this.BtNow, "BtNow");
			this.BtNow.Name = "BtNow";
			this.BtNow.UseVisualStyleBackColor = true;
			this.BtNow.Click += new EventHandler(this.BtNow_Click);
			// 
			// AutoGrundrissUpdate
			// 
			resources.ApplyResources(this.AutoGrundrissUpdate, "AutoGrundrissUpdate");
			this.AutoGrundrissUpdate.Name = "AutoGrundrissUpdate";
			this.AutoGrundrissUpdate.UseVisualStyleBackColor = true;
			// 
			// DiverseSettingsPage
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this.GroupBox2);
			this.Controls.Add(this.UcGroup);
			this.Name = "AiOther";
			this.UcGroup.ResumeLayout(false);
			this.UcGroup.PerformLayout();
			this.GroupBox2.ResumeLayout(false);
			((ISupportInitialize)(this)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion
	}
}
