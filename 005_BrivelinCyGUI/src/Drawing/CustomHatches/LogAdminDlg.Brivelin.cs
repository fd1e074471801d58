/*
 * Designer half of LogAdminDlg. It creates a label and a single text editor, whose Text the other
 * half compares when the dialog finishes, and on disposal it releases the designer components
 * container.
 */
namespace Brivelin.CyGUI.Drawing.CustomHatches
{
    partial class LogAdminDlg
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // The components container is released only on the disposing path, not when called
            // with false.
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

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.label = new Infragistics.Win.Misc.UltraLabel();
            this.textEditorLogAmin = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            ((System.ComponentModel.ISupportInitialize)(this.textEditorLogAmin)).BeginInit();
            this.SuspendLayout();
            // 
            // label
            // 
            this.label.AutoSize = true;
            this.label.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.label.Location = new System.Drawing.Point(12, 17);
            this.label.Name = "label";
            this.label.Size = new System.Drawing.Size(54, 14);
            this.label.TabIndex = 2;
            this.label.Text = "Schlüssel:";
            // 
            // textEditorLogAmin
            // 
            this.textEditorLogAmin.Location = new System.Drawing.Point(86, 13);
            this.textEditorLogAmin.Name = "textEditorLogAmin";
            this.textEditorLogAmin.Size = new System.Drawing.Size(193, 21);
            this.textEditorLogAmin.TabIndex = 3;
            // 
            // LogAdminDlg
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(341, 65);
            this.Controls.Add(this.textEditorLogAmin);
            this.Controls.Add(this.label);
            this.Name = "LogAdminDlg";
            this.Text = "Administratorrechte sichern";
            this.Controls.SetChildIndex(this.label, 0);
            this.Controls.SetChildIndex(this.textEditorLogAmin, 0);
            ((System.ComponentModel.ISupportInitialize)(this.textEditorLogAmin)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private Infragistics.Win.Misc.UltraLabel label;
        /// <summary>
        /// Its Text is read by OnFinishingDialog to decide IsAdmin.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraTextEditor textEditorLogAmin;
    }
}
