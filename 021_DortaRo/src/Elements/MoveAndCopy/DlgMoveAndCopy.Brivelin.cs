/*
 * Designer layout that adds a copy-count spinner, limited to 1 through 1000 and starting at 1, and
 * its label to the translation dialog, sending changes to B1_Copies_ValueChanged.
 */
namespace DortaRo.Elements.MoveAndCopy
{
    partial class DlgMoveAndCopy
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DlgMoveAndCopy));
            this.b1_Copies = new System.Windows.Forms.NumericUpDown();
            this.label4 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.b1_Copies)).BeginInit();
            this.SuspendLayout();
            // 
            // b1_Copies
            // 
            resources.ApplyResources(this.b1_Copies, "b1_Copies");
            this.b1_Copies.Maximum = new decimal(new int[] { 1000, 0, 0, 0 });
            this.b1_Copies.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this.b1_Copies.Name = "b1_Copies";
            this.b1_Copies.Value = new decimal(new int[] { 1, 0, 0, 0 });
            this.b1_Copies.ValueChanged += new System.EventHandler(this.B1_Copies_ValueChanged);
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // DlgMoveAndCopy
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.label4);
            this.Controls.Add(this.b1_Copies);
            this.Name = "DlgMoveAndCopy";
            this.Controls.SetChildIndex(this.b1_Copies, 0);
            this.Controls.SetChildIndex(this.label4, 0);
            ((System.ComponentModel.ISupportInitialize)(this.b1_Copies)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.NumericUpDown b1_Copies;
        private System.Windows.Forms.Label label4;
    }
}
