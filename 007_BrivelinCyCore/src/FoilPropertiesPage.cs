/*
 * A dialog page with a name text box and a numeric level editor that moves values between those
 * controls and the FoilProperties held as the page's Data. Each UpdateDialogData call runs in one
 * direction only, and a flag makes nested calls do nothing.
 */
using System;

using System.ComponentModel;

using System.Windows.Forms;

using Brivelin.CyGUI.Controls;
using Brivelin.CyGUI.Base;
using Brivelin.CyCore;

using Infragistics.Win.UltraWinEditors;

namespace Brivelin.CyCore
{
	public class FoilPropertiesPage : Brivelin.CyGUI.Base.CyUserDialogPage
	{
		private System.ComponentModel.IContainer components;

		private System.Windows.Forms.Label levelLabel;

		private Brivelin.CyGUI.Controls.NumericEditor levelEditor;

		private System.Windows.Forms.Label nameLabel;

		private Infragistics.Win.UltraWinEditors.UltraTextEditor nameEditor;

		public FoilPropertiesPage()
		{
			InitializeComponent();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (this.components != null)
				{
					this.components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		protected override Brivelin.CyGUI.Base.UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
		{
			// A call that arrives while another call is moving values returns NoOperation, so
			// controls and data are not written twice.
			if (this.updatingDialogData)
			{
				return Brivelin.CyGUI.Base.UpdateDialogDataResult.NoOperation;
			}
			Brivelin.CyCore.FoilProperties data = base.Data as Brivelin.CyCore.FoilProperties;
			if (data == null)
			{
				// Data that is not a FoilProperties, null included, yields DataInvalid before the
				// flag is set.
				return Brivelin.CyGUI.Base.UpdateDialogDataResult.DataInvalid;
			}
			this.updatingDialogData = true;
			Brivelin.CyGUI.Base.UpdateDialogDataResult nameChanged;
			// True pulls the editor values into data and reports DataValidated; false pushes data
			// into the editors and reports DialogUpdated.
			if (updateDialogData)
			{
				data.ObjectName = this.nameEditor.Text;
				data.Level = this.levelEditor.Value;
				nameChanged = Brivelin.CyGUI.Base.UpdateDialogDataResult.DataValidated;
			}
			else
			{
				nameChanged = Brivelin.CyGUI.Base.UpdateDialogDataResult.DialogUpdated;
				this.nameEditor.Text = data.ObjectName;
				this.levelEditor.Value = data.Level;
			}
			this.updatingDialogData = false;
			return nameChanged;
		}

		/// <summary>
		/// Builds the two labels and two editors and applies resources to each. The level editor is
		/// limited to -10000 through 10000 and starts at 1 until UpdateDialogData loads real data.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager componentResourceManager = new System.ComponentModel.ComponentResourceManager(typeof(Brivelin.CyCore.FoilPropertiesPage));
			this.levelLabel = new System.Windows.Forms.Label();
			this.levelEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			this.nameLabel = new System.Windows.Forms.Label();
			this.nameEditor = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			((System.ComponentModel.ISupportInitialize)this.levelEditor).BeginInit();
			((System.ComponentModel.ISupportInitialize)this.nameEditor).BeginInit();
			((System.ComponentModel.ISupportInitialize)this).BeginInit();
			base.SuspendLayout();
			componentResourceManager.ApplyResources(this.levelLabel, A.UA.L(9254));
			this.levelLabel.Name = A.UA.L(9254);
			this.levelEditor.BackColor = System.Drawing.Color.Transparent;
			componentResourceManager.ApplyResources(this.levelEditor, A.UA.L(9267));
			this.levelEditor.MaxValue = 10000d;
			this.levelEditor.MinValue = -10000d;
			this.levelEditor.Name = A.UA.L(9267);
			this.levelEditor.Value = 1d;
			this.levelEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			componentResourceManager.ApplyResources(this.nameLabel, A.UA.L(9284));
			this.nameLabel.Name = A.UA.L(9284);
			componentResourceManager.ApplyResources(this.nameEditor, A.UA.L(7839));
			this.nameEditor.Name = A.UA.L(7839);
			base.Controls.Add(this.levelLabel);
			base.Controls.Add(this.levelEditor);
			base.Controls.Add(this.nameLabel);
			base.Controls.Add(this.nameEditor);
			base.Name = A.UA.L(9301);
			componentResourceManager.ApplyResources(this, A.UA.L(7918));
			((System.ComponentModel.ISupportInitialize)this.levelEditor).EndInit();
			((System.ComponentModel.ISupportInitialize)this.nameEditor).EndInit();
			((System.ComponentModel.ISupportInitialize)this).EndInit();
			base.ResumeLayout(false);
			base.PerformLayout();
		}
	}
}
