/*
 * Small dialog with one background check option that starts checked; its title is reset from the
 * resource string Main.id00002 on every layout pass.
 */
namespace Brivelin.PlugIns.PsiTherm.Forms
{
    using Brivelin.PlugIns.PsiTherm.Properties;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    using System.Windows.Forms;

    public class PsiCreateViewDlg : Form
    {
        private System.ComponentModel.IContainer components;
        private UltraCheckEditor m_chkBackground;

        public PsiCreateViewDlg()
        {
            this.InitializeComponent();
        }

        private void Form1_Layout(object sender, LayoutEventArgs e)
        {
            // Runs on each Layout event, so the title comes from the current resource lookup
            // rather than the designer resources.
            base.Text = ResourceHelper.GetString("Main.id00002");
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager manager = new System.ComponentModel.ComponentResourceManager(typeof(PsiCreateViewDlg));
            this.m_chkBackground = new UltraCheckEditor();
            this.m_chkBackground.BeginInit();
            base.SuspendLayout();
            this.m_chkBackground.Checked = true;
            this.m_chkBackground.CheckState = CheckState.Checked;
            manager.ApplyResources(this.m_chkBackground, "m_chkBackground");
            this.m_chkBackground.Name = "m_chkBackground";
            manager.ApplyResources(this, "$this");
            base.AutoScaleMode = AutoScaleMode.Font;
            base.Controls.Add(this.m_chkBackground);
            this.Name = "Brivelin.PlugIns.PsiTherm.Forms.PsiCreateViewDlg";
            base.ShowIcon = false;
            base.Layout += new LayoutEventHandler(this.Form1_Layout);
            this.m_chkBackground.EndInit();
            base.ResumeLayout(false);
        }
    }
}
