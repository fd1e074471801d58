namespace Brivelin.PlugIns.PsiTherm.L2DMatrix
{
    public class HintMultTempAssDlg : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;

        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ultraCheckEditorDoNotShowAgain;
        private Infragistics.Win.Misc.UltraGroupBox bodyGroupBox;
        private Infragistics.Win.Misc.UltraButton CloseButton;
        private Infragistics.Win.Misc.UltraButton KeepInMindButton;
        private System.Windows.Forms.RichTextBox bodyRichTextBox;
        private Brivelin.CyGUI.Sketches.SketchStatic sketch;

        private Infragistics.Win.Misc.UltraGroupBox sketchGroupBox;

        public HintMultTempAssDlg()
        {
            InitializeComponent();
        }

        #region Vom Windows Form-Designer generierter Code

        /// <summary>
        /// Bereinigung der verwendeten Ressourcen.
        /// </summary>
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
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.ultraCheckEditorDoNotShowAgain = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.bodyGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.sketchGroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.CloseButton = new Infragistics.Win.Misc.UltraButton();
            this.KeepInMindButton = new Infragistics.Win.Misc.UltraButton();
            this.bodyRichTextBox = new System.Windows.Forms.RichTextBox();
            this.sketch = new Brivelin.CyGUI.Sketches.SketchStatic();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditorDoNotShowAgain)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bodyGroupBox)).BeginInit();
            this.bodyGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.sketchGroupBox)).BeginInit();
            this.sketchGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.sketch)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraCheckEditorDoNotShowAgain
            // 
            this.ultraCheckEditorDoNotShowAgain.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ultraCheckEditorDoNotShowAgain.BackColor = System.Drawing.Color.Transparent;
            this.ultraCheckEditorDoNotShowAgain.BackColorInternal = System.Drawing.Color.Transparent;
            this.ultraCheckEditorDoNotShowAgain.Location = new System.Drawing.Point(12, 472);
            this.ultraCheckEditorDoNotShowAgain.Name = "ultraCheckEditorDoNotShowAgain";
            this.ultraCheckEditorDoNotShowAgain.Size = new System.Drawing.Size(281, 20);
            this.ultraCheckEditorDoNotShowAgain.TabIndex = 29;
            this.ultraCheckEditorDoNotShowAgain.Text = "Diesen Dialog beim nächsten Mal nicht mehr anzeigen";
            // 
            // bodyGroupBox
            // 
            this.bodyGroupBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.bodyGroupBox.Controls.Add(this.bodyRichTextBox);
            this.bodyGroupBox.Location = new System.Drawing.Point(12, 12);
            this.bodyGroupBox.Name = "bodyGroupBox";
            this.bodyGroupBox.Size = new System.Drawing.Size(281, 443);
            this.bodyGroupBox.TabIndex = 30;
            this.bodyGroupBox.Text = "Hinweis";
            // 
            // sketchGroupBox
            // 
            this.sketchGroupBox.Controls.Add(this.sketch);
            this.sketchGroupBox.Location = new System.Drawing.Point(299, 12);
            this.sketchGroupBox.Name = "sketchGroupBox";
            this.sketchGroupBox.Size = new System.Drawing.Size(372, 443);
            this.sketchGroupBox.TabIndex = 32;
            this.sketchGroupBox.Text = "Mittelungsräume";
            // 
            // CloseButton
            // 
            this.CloseButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CloseButton.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.CloseButton.Location = new System.Drawing.Point(482, 469);
            this.CloseButton.Name = "CloseButton";
            this.CloseButton.Size = new System.Drawing.Size(90, 26);
            this.CloseButton.TabIndex = 34;
            this.CloseButton.Text = "Schließen";
            // 
            // KeepInMindButton
            // 
            this.KeepInMindButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.KeepInMindButton.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.KeepInMindButton.Location = new System.Drawing.Point(578, 469);
            this.KeepInMindButton.Name = "KeepInMindButton";
            this.KeepInMindButton.Size = new System.Drawing.Size(90, 26);
            this.KeepInMindButton.TabIndex = 33;
            this.KeepInMindButton.Text = "Beibehalten";
            // 
            // bodyRichTextBox
            // 
            this.bodyRichTextBox.BackColor = System.Drawing.SystemColors.ButtonFace;
            this.bodyRichTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.bodyRichTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.bodyRichTextBox.Enabled = false;
            this.bodyRichTextBox.Font = new System.Drawing.Font("Calibri", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.bodyRichTextBox.Location = new System.Drawing.Point(3, 16);
            this.bodyRichTextBox.Name = "bodyRichTextBox";
            this.bodyRichTextBox.Size = new System.Drawing.Size(275, 424);
            this.bodyRichTextBox.TabIndex = 1;
            this.bodyRichTextBox.Text = "";
            // 
            // sketch
            // 
            this.sketch.BackColor = System.Drawing.Color.White;
            this.sketch.Dock = System.Windows.Forms.DockStyle.Fill;
            this.sketch.Location = new System.Drawing.Point(3, 16);
            this.sketch.Name = "ultraPictureBoxChart";
            this.sketch.Size = new System.Drawing.Size(366, 424);
            this.sketch.TabIndex = 31;
            this.sketch.TabStop = false;
            // 
            // HintMultTempAssDlg
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(683, 501);
            this.Controls.Add(this.CloseButton);
            this.Controls.Add(this.KeepInMindButton);
            this.Controls.Add(this.sketchGroupBox);
            this.Controls.Add(this.bodyGroupBox);
            this.Controls.Add(this.ultraCheckEditorDoNotShowAgain);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "HintMultTempAssDlg";
            this.ShowIcon = false;
            this.Text = "Hinweis";
            ((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditorDoNotShowAgain)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bodyGroupBox)).EndInit();
            this.bodyGroupBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.sketchGroupBox)).EndInit();
            this.sketchGroupBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.sketch)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
