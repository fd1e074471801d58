/*
 * Hosts a PrintPreviewControl that fills a sizable, non-modal dialog and shows the Brivelin
 * PrintDocument assigned through Document. The designer setup starts the control with AutoZoom off
 * and a fixed zoom. Form_Load switches AutoZoom back on once the form loads.
 * controlZoomOnDoubleClick doubles the zoom, or halves it while Shift is held.
 */
namespace Brivelin.CyCore.Printing
{
	using System;
	using System.Windows.Forms;
	using System.ComponentModel;
	using System.Drawing;
	using System.Drawing.Printing;
	using A;
	using Brivelin.CyCore;
	using Brivelin.CyCore.Tools;
	using Brivelin.CyGUI.Base;
	using Brivelin.CyMath;
	using Brivelin.CyMath.Geo3D;
	using Brivelin.PrilaZo;
	using ResourceHelper = Brivelin.CyCore.ResourceHelper;


	public class CustomPrintPreviewDialog : CyDialog
	{
		#region members
		private System.Windows.Forms.PrintPreviewControl printPreviewControl1;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components;
		#endregion


		public CustomPrintPreviewDialog() : base(DialogCreateFlags.AutoInitialize | DialogCreateFlags.IsNonModalDialog)
		{
			this.InitializeComponent();
			// The title is set after InitializeComponent because that method resets Text to an
			// empty string.
			this.Text = ResourceHelper.GetString(UA.L(16438));
		}

		protected override void Dispose(bool disposing)
		{
			// components is released only on an explicit Dispose and only when it exists. Base
			// cleanup then runs in every case.
			if (disposing && (this.components != null))
			{
				this.components.Dispose();
			}
			
			base.Dispose(disposing);
		}

		
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.printPreviewControl1 = new System.Windows.Forms.PrintPreviewControl();
			this.SuspendLayout();
			// 
			// printPreviewControl1
			// 
			this.printPreviewControl1.AutoZoom = false;
			this.printPreviewControl1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.printPreviewControl1.Location = new System.Drawing.Point(0, 0);
			this.printPreviewControl1.Name = UA.L(16350);
			this.printPreviewControl1.Size = new System.Drawing.Size(560, 674);
			this.printPreviewControl1.TabIndex = 0;
			this.printPreviewControl1.Zoom = 0.1D;
			// 
			// PrintPreviewDialogEx
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(596, 674);
			this.Controls.Add(this.printPreviewControl1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
			this.Name = UA.L(16389);
			this.Text = "";
			this.Load += new System.EventHandler(this.Form_Load);
			this.Controls.SetChildIndex(this.printPreviewControl1, 0);
			this.ResumeLayout(false);

		}
		#endregion


		private void controlZoomOnDoubleClick(object sender, System.EventArgs e)
		{
			// With no Shift key held the zoom doubles, so 0.5 becomes 1.0. With Shift held it
			// halves, so 1.0 becomes 0.5.
			if ((Control.ModifierKeys & Keys.Shift) == System.Windows.Forms.Keys.None)
			{
				// Zoom in
				printPreviewControl1.Zoom *= 2;
				return;
			}
			
			// Zoom out
			printPreviewControl1.Zoom /= 2;
		}


		private void Form_Load(object sender, System.EventArgs e)
		{
			// Turning AutoZoom on here overrides the fixed 0.1 zoom from the designer, so the page
			// is fitted once the form has its final size.
			printPreviewControl1.AutoZoom = true;
		}


		/// <summary>
		/// Hides the base Document with the derived type. The setter only takes the Brivelin type,
		/// so the getter's cast holds when the document was set through this property.
		/// </summary>
		public new Brivelin.CyCore.Printing.PrintDocument Document 
		{
			get 
			{
				return (Brivelin.CyCore.Printing.PrintDocument) printPreviewControl1.Document;
			}
			set 
			{
				printPreviewControl1.Document = value;
			}
		}
	}
}
