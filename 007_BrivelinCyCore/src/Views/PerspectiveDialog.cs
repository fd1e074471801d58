/*
 * Provides a dialog with two numeric editors for a perspective view's angle and slope. The values
 * live in two fields, not in the editors. Each editor's ValueChanged handler copies user edits
 * into its field, and RefreshValues pushes the fields back into the editors. So callers set
 * ViewAngle and Slope, call RefreshValues before showing the dialog, and read the properties
 * afterwards.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Brivelin.CyCore.Views
{
	/// <summary>
	/// Dialog for editing the view angle and slope of a perspective view.
	/// </summary>
	public class PerspectiveDialog : CyGUI.Base.CyDialog
	{
		private double angle;
		private double slope;

		/// <summary>
		/// Standard constructor.
		/// </summary>
		public PerspectiveDialog()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Retrieves the view angle value from control.
		/// </summary>
		private void   _slotViewAngleValueChanged(object source, System.EventArgs e)
		{
			this.angle = angleEditor.Value;
		}

		/// <summary>
		/// Retrieves the slope value from control.
		/// </summary>
		private void   _slotSlopeValueChanged(object source, System.EventArgs e)
		{
			this.slope = slopeEditor.Value;
		}

		/// <summary>
		/// Refreshes all controled values.
		/// </summary>
		public void RefreshValues()
		{
			// Setting ViewAngle or Slope alone leaves the editors unchanged, so this call is
			// needed for the dialog to display new values.
			angleEditor.Value = angle;
			slopeEditor.Value = slope;
		}

		/// <summary>
		/// Gets or sets the perspective angle.
		/// </summary>
		public double ViewAngle
		{
			get
			{
				return this.angle;
			}
			set
			{
				this.angle = value;
			}
		}

		/// <summary>
		/// Gets or sets the slope of distance.
		/// </summary>
		public double Slope
		{
			get
			{
				return this.slope;
			}
			set
			{
				this.slope = value;
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}

			// call base class method and pass results
			base.Dispose (disposing);
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Both editors start at 1, are bounded to -1000..1000, and are wired to the handlers that
		/// keep the fields in step.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PerspectiveDialog));
			this.angleLabel = new System.Windows.Forms.Label();
			this.angleEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			this.slopeLabel = new System.Windows.Forms.Label();
			this.slopeEditor = new Brivelin.CyGUI.Controls.NumericEditor();
			((System.ComponentModel.ISupportInitialize)(this.angleEditor)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.slopeEditor)).BeginInit();
			this.SuspendLayout();
			// 
			// angleLabel
			// 
			resources.ApplyResources(this.angleLabel, "angleLabel");
			this.angleLabel.Name = "angleLabel";
			// 
			// angleEditor
			// 
			this.angleEditor.BackColor = System.Drawing.Color.Transparent;
			this.angleEditor.DecimalPlaces = -4;
			resources.ApplyResources(this.angleEditor, "angleEditor");
			this.angleEditor.MaxValue = 1000;
			this.angleEditor.MinValue = -1000;
			this.angleEditor.Name = "angleEditor";
			this.angleEditor.Value = 1;
			this.angleEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			this.angleEditor.ValueChanged += new System.EventHandler(this._slotViewAngleValueChanged);
			// 
			// slopeLabel
			// 
			resources.ApplyResources(this.slopeLabel, "slopeLabel");
			this.slopeLabel.Name = "slopeLabel";
			// 
			// slopeEditor
			// 
			this.slopeEditor.BackColor = System.Drawing.Color.Transparent;
			this.slopeEditor.DecimalPlaces = -4;
			resources.ApplyResources(this.slopeEditor, "slopeEditor");
			this.slopeEditor.MaxValue = 1000;
			this.slopeEditor.MinValue = -1000;
			this.slopeEditor.Name = "slopeEditor";
			this.slopeEditor.Value = 1;
			this.slopeEditor.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
			this.slopeEditor.ValueChanged += new System.EventHandler(this._slotSlopeValueChanged);
			// 
			// PerspectiveDialog
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.angleLabel);
			this.Controls.Add(this.angleEditor);
			this.Controls.Add(this.slopeLabel);
			this.Controls.Add(this.slopeEditor);
			this.Name = "PerspectiveDialog";
			((System.ComponentModel.ISupportInitialize)(this.angleEditor)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.slopeEditor)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label angleLabel;
		private CyGUI.Controls.NumericEditor angleEditor;
		private System.Windows.Forms.Label slopeLabel;
		private CyGUI.Controls.NumericEditor slopeEditor;
	}
}
