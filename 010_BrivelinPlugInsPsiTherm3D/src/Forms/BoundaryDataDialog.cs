/*
 * A dialog edits a copy of a Boundary4108Entry through an embedded BoundaryDataCrtl, so the
 * caller's entry is left untouched and the edited copy is read back through BoundData. When the
 * dialog initialises, the copy is handed to the control before the base initialisation runs. Each
 * dialog change then calls UpdateDialogData(true). The parameterless constructor leaves the entry
 * null.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;
using Brivelin.CyMath;
using Brivelin.CyMath.Geo3D;
using Brivelin.CyGUI;
using Brivelin.CyGUI.Base;
using Brivelin.DalraVel;
using Brivelin.PrilaZo;

using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;

namespace Brivelin.PlugIns.PsiTherm3D.Forms
{
    /// <summary>
	/// BoundaryDataDialog
	/// </summary>
	public class BoundaryDataDialog : CyDialog 
	{
		private Boundary4108Entry boundData = null;
		private List<Boundary4108Entry> bounDatas = new List<Boundary4108Entry>();
		System.ComponentModel.IContainer components;
		private System.Windows.Forms.ColorDialog colorDialog1;
		private Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys.BoundaryDataCrtl boundaryDataCrtl1;

		public BoundaryDataDialog()
		{
			// Required for Win Form Designer support
			InitializeComponent();
		}

		public BoundaryDataDialog(BoundaryType bounType, Boundary4108Entry boundData)
		{
			this.boundData = new Boundary4108Entry();
			this.boundData.CopyValuesFrom(boundData);
			// The type is set after copying, so the bounType argument replaces whatever type the
			// source entry held.
			this.boundData.type = bounType;
			InitializeComponent();
		}

		public Boundary4108Entry BoundData
		{
			get
			{
				return this.boundData;
			}
		}

		// General
		protected override void OnDialogChanged(object sender, EventArgs e)
		{
			base.OnDialogChanged(sender, e);

            // The result of UpdateDialogData is not used here.
            UpdateDialogDataResult iResult = this.UpdateDialogData(true);
        }

		/// <summary>
		/// Dialog load handler
		/// </summary>
		protected override void OnInitDialog(object sender, CyInitDialogEventArgs e)
		{
            this.Local_OnInitDialogPage();
            base.OnInitDialog(sender, e);
		}

        protected void Local_OnInitDialogPage()
        {
            try
            {
                // Any exception from the control is swallowed, so the dialog still opens even if
                // the entry could not be shown.
                this.boundaryDataCrtl1.BOUND_SetDscipt(this.boundData);
            }
            catch
            {
            }
        }
		#region Win Form Designer generated code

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
		/// Required method for Designer support - do not modify
		/// the contents of this method with the Code Editor.
		/// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BoundaryDataDialog));
            this.colorDialog1 = new System.Windows.Forms.ColorDialog();
            this.boundaryDataCrtl1 = new Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys.BoundaryDataCrtl();
            this.SuspendLayout();
            // 
            // boundaryDataCrtl1
            // 
            resources.ApplyResources(this.boundaryDataCrtl1, "boundaryDataCrtl1");
            this.boundaryDataCrtl1.Name = "boundaryDataCrtl1";
            // 
            // BoundaryDataDialog
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.boundaryDataCrtl1);
            this.Name = "BoundaryDataDialog";
            this.ResumeLayout(false);
        }
        #endregion

    }
}
