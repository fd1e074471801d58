/*
 * Dialog page for PSI detail properties. It hosts one numeric box bound to the properties' Size,
 * plus a PsiThermMainCrtl that handles the remaining values. UpdateDialogData moves Size between
 * the Data object and the box in the requested direction, then passes the same properties and
 * direction on to the main control. The updatingDialogData flag makes calls that arrive while an
 * update is running return without effect.
 */
namespace Brivelin.PlugIns.PsiTherm.Elements.Pages
{
	using System;
	using System.ComponentModel;
	using System.Windows.Forms;
	using System.Drawing;

	using CyCore;
	using Brivelin.PrilaZo;
	using CyMath;
	using CyMath.Collections;
	using CyMath.Geo3D;
	using CyMath.Geo2D;
	using CyGUI.Base;
	using CyCore.Collections;
	using CyGUI.Controls;
	using CyCore.V2D;
	using CyGUI.Drawing;

	using Brivelin.AECPlus.Tools;
	using Brivelin.PlugIns.PsiTherm.Forms;
	
	using Infragistics.Win;
	using Infragistics.Win.Misc;

	/// ----------------------------------------------------------------------------------------
	/// <summary>
	/// Dialog page to enter psi detail properties.
	/// </summary>
	/// ----------------------------------------------------------------------------------------
	public class PsiDetailPage : CyUserDialogPage
	{
		/// <summary>
		/// Created in the constructor; its drawing-change and calculation-change events go to the
		/// PsiTherm handlers.
		/// </summary>
		private PsiThermMainCrtl m_PsiThermMainCtrl;
		#region Constructors, Destructor
		/// <summary>
		/// The main control is built after InitializeComponent, so it is added to Controls after
		/// the designer-built group box, at a fixed position and size.
		/// </summary>
		public PsiDetailPage()
		{
			// This call is required by the Windows.Forms Designer.
			this.InitializeComponent();

			// 1)
			//create main control
			this.m_PsiThermMainCtrl = new PsiThermMainCrtl();

			// 2)
			//register events
			this.m_PsiThermMainCtrl.OnChangeDrawingProperties += new PsiThermEvents.OnChangeDrawingPropertiesEventHandler(PsiTherm.ChangeDrawingProperties);
			this.m_PsiThermMainCtrl.OnChangeCalculateProperties += new PsiThermEvents.OnChangeCalculatePropertiesEventHandler(PsiTherm.ChangeCalculateProperties);
			
			// 3)
			//position and add main control
			this.m_PsiThermMainCtrl.BackColor = System.Drawing.Color.Transparent;
			this.m_PsiThermMainCtrl.Location = new System.Drawing.Point(3, 127);
			this.m_PsiThermMainCtrl.Name = A.TF.L(71727);
			this.m_PsiThermMainCtrl.Size = new System.Drawing.Size(290, 307);
			this.m_PsiThermMainCtrl.TabIndex = 7;
			this.Controls.Add(this.m_PsiThermMainCtrl);
		}

		/// <summary>Called when the user has finished the dialog. The method should be usedto end the dialog. The <see cref="CyFinishDialogEventArgs.Result"/> member indicates whether the finish button OK or Cancel shall be used.</summary>
		protected override void OnFinishedDialogPage(object sender, CyFinishDialogEventArgs e)
		{
			DialogResult dialogResult = e.Result;

			base.OnFinishedDialogPage(sender, e);
		}
		#endregion

		#region Override: CyD.CyUserDialogPage
		/// ------------------------------------------------------------------------------------
		/// <summary>
		/// Load or Save Page-Dialog
		/// </summary>
		/// <param name="updateDialogData">if data should set to Dialog</param>
		/// <returns>
		/// UpdateDialogDataResult.None: no changes ,  UpdateDialogDataResult.ObjectOnly:
		/// if dialog changed object, UpdateDialogDataResult.DialogOnly: if object changed dialog
		/// </returns>
		/// ------------------------------------------------------------------------------------
		protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			try
			{
				// A call made while an update is running returns None at once without touching the
				// data.
				if (this.updatingDialogData)
					return UpdateDialogDataResult.None;

				// Data that is not a PsiDetailProperties ends the call with Failed.
				PsiDetailProperties ps = this.Data as PsiDetailProperties;
				if (ps == null)
					return UpdateDialogDataResult.Failed;

				CyGUI.Base.UpdateDialogDataResult updatedValues = UpdateDialogDataResult.None;

				// false copies from the object to the dialog (Size into the box) and returns
				// ObjectOnly; true copies the box back into Size and returns DialogOnly. Only the
				// false branch sets updatingDialogData, so nested calls are blocked only while the
				// dialog is being loaded.
				if (updateDialogData == false)
				{
					// Transfer values from the object to the dialog

					// Update internal dialog state (currently we don't have to keep track
					// of it, since we don't react on control changes, because we use the
					// named dialog values)
					updatingDialogData = true;

					this.numStrasse_LabelWidth.Value = ps.Size;
					
					//Update Value
					updatedValues = UpdateDialogDataResult.ObjectOnly;
				}
				else
				{

					// Trasfer values from the dialog to the object

					// Update the object data
					ps.Size = this.numStrasse_LabelWidth.Value;
					updatedValues = UpdateDialogDataResult.DialogOnly;
				}

				// The main control receives the same properties and direction, so it loads or
				// stores its own values in step with the Size box.
				if (m_PsiThermMainCtrl != null)
				{
					//handle real values
					this.m_PsiThermMainCtrl.SetPsiDetailPropertiesReference(ps, null);

					this.m_PsiThermMainCtrl.UpdateDialogData(updateDialogData);
				}

				// Reset at the end of both branches. An exception skips this line; the catch block
				// resets the flag then.
				this.updatingDialogData = false;

				return updatedValues;
			}
			catch (Exception ex)
			{
				// The flag is cleared here as well, so an exception does not leave the page
				// ignoring all later updates; the result in this case is None, not Failed.
				this.updatingDialogData = false;
				Logging.Log(this, ex.StackTrace, LoggingType.Error);
				return UpdateDialogDataResult.None;
			}
		}
		#endregion

		#region Dispose
		/// <summary>
		/// When disposing explicitly, the designer component container is disposed first; the base
		/// class then releases the rest.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose(disposing);
		}
		#endregion

		#region Windows Form Designer generated code

		/// <summary>
		/// The only control that UpdateDialogData reads or writes; it carries
		/// PsiDetailProperties.Size.
		/// </summary>
		private BatiNumericBox numStrasse_LabelWidth;
		private UltraLabel ultraLabelWinkel;
		private BatiNumericBox numBrtiefe;
		private UltraLabel ultraLabelStrassenbreite;
		private BatiNumericBox numBrlgth;
		private UltraLabel ultraLabel30;
		private UltraGroupBox ultraGroupBoxDetail;

		private System.ComponentModel.IContainer components;

		/// -----------------------------------------------------------------------------------
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		/// -----------------------------------------------------------------------------------
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PsiDetailPage));
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
		    this.numStrasse_LabelWidth = new Brivelin.AECPlus.Tools.BatiNumericBox();
		    this.ultraLabelWinkel = new Infragistics.Win.Misc.UltraLabel();
            this.numBrtiefe = new BatiNumericBox();
		    this.ultraLabelStrassenbreite = new Infragistics.Win.Misc.UltraLabel();
            this.numBrlgth = new BatiNumericBox();
            this.ultraLabel30 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraGroupBoxDetail = new Infragistics.Win.Misc.UltraGroupBox();
            ((System.ComponentModel.ISupportInitialize)(this.numStrasse_LabelWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numBrtiefe)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numBrlgth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxDetail)).BeginInit();
            this.ultraGroupBoxDetail.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // numStrasse_LabelWidth
            // 
            this.numStrasse_LabelWidth.BackColor = System.Drawing.Color.Transparent;
            this.numStrasse_LabelWidth.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Tag;
            resources.ApplyResources(this.numStrasse_LabelWidth, A.TF.L(71655));
            this.numStrasse_LabelWidth.LabelWidth = 40;
            this.numStrasse_LabelWidth.MaxValue = 9999;
            this.numStrasse_LabelWidth.MinValue = -9999;
            this.numStrasse_LabelWidth.Name = A.TF.L(71655);
            this.numStrasse_LabelWidth.Value = 1;
            this.numStrasse_LabelWidth.ValueType = CyGUI.Controls.NumericValueType.Base;
            // 
            // ultraLabelWinkel
            // 
            appearance1.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance1, A.TF.L(37447));
            resources.ApplyResources(appearance1.FontData, A.TF.L(37470));
            appearance1.ForceApplyResources = A.TF.L(37235);
            this.ultraLabelWinkel.Appearance = appearance1;
            resources.ApplyResources(this.ultraLabelWinkel, A.TF.L(51902));
            this.ultraLabelWinkel.Name = A.TF.L(51902);
            // 
            // numBrtiefe
            // 
            this.numBrtiefe.BackColor = System.Drawing.Color.Transparent;
            this.numBrtiefe.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Tag;
            resources.ApplyResources(this.numBrtiefe, A.TF.L(71670));
            this.numBrtiefe.LabelWidth = 40;
            this.numBrtiefe.MaxValue = 9999;
            this.numBrtiefe.MinValue = -9999;
            this.numBrtiefe.Name = A.TF.L(71670);
            this.numBrtiefe.Value = 1;
            this.numBrtiefe.ValueType = CyGUI.Controls.NumericValueType.Base;
            // 
            // ultraLabelStrassenbreite
            // 
            appearance2.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance2, A.TF.L(37171));
            resources.ApplyResources(appearance2.FontData, A.TF.L(37194));
            appearance2.ForceApplyResources = A.TF.L(37235);
            this.ultraLabelStrassenbreite.Appearance = appearance2;
            resources.ApplyResources(this.ultraLabelStrassenbreite, A.TF.L(35943));
            this.ultraLabelStrassenbreite.Name = A.TF.L(35943);
            // 
            // numBrlgth
            // 
            this.numBrlgth.BackColor = System.Drawing.Color.Transparent;
            this.numBrlgth.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Tag;
            resources.ApplyResources(this.numBrlgth, A.TF.L(71685));
            this.numBrlgth.LabelWidth = 40;
            this.numBrlgth.MaxValue = 9999;
            this.numBrlgth.MinValue = -9999;
            this.numBrlgth.Name = A.TF.L(71685);
            this.numBrlgth.Value = 1;
            this.numBrlgth.ValueType = CyGUI.Controls.NumericValueType.Base;
            // 
            // ultraLabel30
            // 
            appearance3.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance3, A.TF.L(38085));
            resources.ApplyResources(appearance3.FontData, A.TF.L(38969));
            appearance3.ForceApplyResources = A.TF.L(37235);
            this.ultraLabel30.Appearance = appearance3;
            resources.ApplyResources(this.ultraLabel30, A.TF.L(38108));
            this.ultraLabel30.Name = A.TF.L(38108);
            // 
            // ultraGroupBoxDetail
            // 
            this.ultraGroupBoxDetail.Controls.Add(this.ultraLabelStrassenbreite);
            this.ultraGroupBoxDetail.Controls.Add(this.numStrasse_LabelWidth);
            this.ultraGroupBoxDetail.Controls.Add(this.ultraLabel30);
            this.ultraGroupBoxDetail.Controls.Add(this.ultraLabelWinkel);
            this.ultraGroupBoxDetail.Controls.Add(this.numBrlgth);
            this.ultraGroupBoxDetail.Controls.Add(this.numBrtiefe);
            resources.ApplyResources(this.ultraGroupBoxDetail, A.TF.L(42346));
            this.ultraGroupBoxDetail.Name = A.TF.L(42346);
            this.ultraGroupBoxDetail.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007;
            // 
            // PsiDetailPage
            // 
            resources.ApplyResources(this, A.TF.L(37666));
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ultraGroupBoxDetail);
            this.Name = A.TF.L(71700);
            ((System.ComponentModel.ISupportInitialize)(this.numStrasse_LabelWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numBrtiefe)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numBrlgth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxDetail)).EndInit();
            this.ultraGroupBoxDetail.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion
	}
}
