/*
 * Builds a plain form holding a single check editor, with its layout and text applied from
 * resources and the maximize and minimize boxes turned off; only the constructor, Dispose and
 * InitializeComponent act on it.
 */
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
    public class PsiThermMultiTempDlg : Form
    {
        private IContainer components;
        private UltraCheckEditor multiTempCheckEditor;
        public PsiThermMultiTempDlg()
        {
            this.InitializeComponent();
        }
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
        private void InitializeComponent()
        {
            ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(PsiThermMultiTempDlg));
            this.multiTempCheckEditor = new UltraCheckEditor();
            ((ISupportInitialize)this.multiTempCheckEditor).BeginInit();
            base.SuspendLayout();
            componentResourceManager.ApplyResources(this.multiTempCheckEditor, A.TF.L(51286));
            this.multiTempCheckEditor.Name = A.TF.L(51286);
            componentResourceManager.ApplyResources(this, A.TF.L(37666));
            this.AutoScaleMode = AutoScaleMode.Font;
            base.Controls.Add(this.multiTempCheckEditor);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = A.TF.L(51327);
            ((ISupportInitialize)this.multiTempCheckEditor).EndInit();
            base.ResumeLayout(false);
        }
    }
}
