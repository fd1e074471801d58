/*
 * Designer layout for the translation dialog: X, Y and Z length boxes limited to -1000..1000 with
 * a designer default of 1, their labels, and an OK button that is also the AcceptButton. All three
 * boxes share one ValueChanged handler, so an edit in any of them sends the whole offset.
 */
namespace DortaRo.Elements.MoveAndCopy
{
    partial class DlgTranslations
    {
        private System.ComponentModel.IContainer components = null;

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

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DlgTranslations));
            this.b1_NumX = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.label1 = new System.Windows.Forms.Label();
            this.b2_NumY = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.label2 = new System.Windows.Forms.Label();
            this.b3_NumZ = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.label3 = new System.Windows.Forms.Label();
            this.b1_Ok = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.b1_NumX)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.b2_NumY)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.b3_NumZ)).BeginInit();
            this.SuspendLayout();
            // 
            // b1_NumX
            // 
            this.b1_NumX.BackColor = System.Drawing.Color.Transparent;
            this.b1_NumX.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Length;
            this.b1_NumX.LabelWidth = 40;
            resources.ApplyResources(this.b1_NumX, "b1_NumX");
            this.b1_NumX.MaxValue = 1000D;
            this.b1_NumX.MinValue = -1000D;
            this.b1_NumX.Name = "b1_NumX";
            this.b1_NumX.Value = 1D;
            this.b1_NumX.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            this.b1_NumX.ValueChanged += new System.EventHandler(this.B1_NumX_ValueChanged_1);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // b2_NumY
            // 
            this.b2_NumY.BackColor = System.Drawing.Color.Transparent;
            this.b2_NumY.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Length;
            this.b2_NumY.LabelWidth = 40;
            resources.ApplyResources(this.b2_NumY, "b2_NumY");
            this.b2_NumY.MaxValue = 1000D;
            this.b2_NumY.MinValue = -1000D;
            this.b2_NumY.Name = "b2_NumY";
            this.b2_NumY.Value = 1D;
            this.b2_NumY.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            this.b2_NumY.ValueChanged += new System.EventHandler(this.B1_NumX_ValueChanged_1);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // b3_NumZ
            // 
            this.b3_NumZ.BackColor = System.Drawing.Color.Transparent;
            this.b3_NumZ.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Length;
            this.b3_NumZ.LabelWidth = 40;
            resources.ApplyResources(this.b3_NumZ, "b3_NumZ");
            this.b3_NumZ.MaxValue = 1000D;
            this.b3_NumZ.MinValue = -1000D;
            this.b3_NumZ.Name = "b3_NumZ";
            this.b3_NumZ.Value = 1D;
            this.b3_NumZ.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            this.b3_NumZ.ValueChanged += new System.EventHandler(this.B1_NumX_ValueChanged_1);
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // b1_Ok
            // 
            resources.ApplyResources(this.b1_Ok, "b1_Ok");
            this.b1_Ok.Name = "b1_Ok";
            this.b1_Ok.UseVisualStyleBackColor = true;
            this.b1_Ok.Click += new System.EventHandler(this.B1_Ok_Click);
            // 
            // DlgTranslations
            // 
            this.AcceptButton = this.b1_Ok;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.b1_Ok);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.b3_NumZ);
            this.Controls.Add(this.b2_NumY);
            this.Controls.Add(this.b1_NumX);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DlgTranslations";
            this.ShowIcon = false;
            this.Load += new System.EventHandler(this.DlgRechteFaces_Load);
            this.Activated += new System.EventHandler(this.DlgMove_Activated);
            this.Layout += new System.Windows.Forms.LayoutEventHandler(this.DlgMove_Layout);
            ((System.ComponentModel.ISupportInitialize)(this.b1_NumX)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.b2_NumY)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.b3_NumZ)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private Brivelin.AECPlus.Tools.BatiNumericBox b1_NumX;
        private System.Windows.Forms.Label label1;
        private Brivelin.AECPlus.Tools.BatiNumericBox b2_NumY;
        private System.Windows.Forms.Label label2;
        private Brivelin.AECPlus.Tools.BatiNumericBox b3_NumZ;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Button b1_Ok;
    }
}
