/*
 * Dialog that edits two climatic temperatures on a clone of PsiDetailProperties and shows their
 * difference. On load, and after each edit to either editable NumericEditor, cb_ValueChanged
 * copies the editors into detailProps. UpdateValues then writes the stored values back into the
 * editors. bLoading stops the editors' ValueChanged events from re-entering during that
 * write-back. Callers read the edited copy through PsiDetailProps.
 */
namespace Brivelin.PlugIns.PsiTherm.Forms
{
    using Brivelin.CyGUI.Controls;
    using Brivelin.PlugIns.PsiTherm.Elements;
    using Infragistics.Win;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    using System;
    using System.Drawing;
    using System.Windows.Forms;

    public class PsiClimaticConditions : Form
    {
        /// <summary>
        /// Set while UpdateValues writes to the editors, so their ValueChanged handler skips
        /// copying values back into detailProps.
        /// </summary>
        private bool bLoading;
        private PsiDetailProperties detailProps;
        private System.ComponentModel.IContainer components;
        private UltraButton ultraButtonOk;
        private UltraLabel ultraLabel5;
        private UltraLabel ultraLabel6;
        private UltraLabel ultraLabelClimatic_Temperature;
        private UltraLabel ultraLabelHead;
        private UltraLabel ultraLabelIntS_Temperature;
        private UltraLabel ultraLabelOut_Temperature;
        private NumericEditor udLeT_Temp;
        private NumericEditor udTemperature;
        private NumericEditor udTemperatureOutside;

        public PsiClimaticConditions()
        {
            this.InitializeComponent();
        }

        public PsiClimaticConditions(PsiDetailProperties psiDetailProps)
        {
            this.InitializeComponent();
            // Edits go to the object returned by Clone, not to the psiDetailProps argument itself.
            this.detailProps = psiDetailProps.Clone() as PsiDetailProperties;
        }

        private void Form1_Load(object sender, EventArgs e)
        {
            this.UpdateValues();
        }

        private void cb_ValueChanged(object sender, EventArgs e)
        {
            if (!this.bLoading)
            {
                this.detailProps.CalcClimaticInsideTemperature = this.udTemperatureOutside.Value;
                this.detailProps.CalcClimaticOutsideTemperature = this.udLeT_Temp.Value;
                // The delta is the first editor minus the second; for example, 20 and -5 give 25.
                this.detailProps.CalcPsiDeltaTemValue = this.udTemperatureOutside.Value - this.udLeT_Temp.Value;
                this.UpdateValues();
            }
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
            Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager manager = new System.ComponentModel.ComponentResourceManager(typeof(PsiClimaticConditions));
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            this.ultraLabelHead = new UltraLabel();
            this.udTemperature = new NumericEditor();
            this.ultraLabelIntS_Temperature = new UltraLabel();
            this.udTemperatureOutside = new NumericEditor();
            this.ultraLabelOut_Temperature = new UltraLabel();
            this.udLeT_Temp = new NumericEditor();
            this.ultraLabelClimatic_Temperature = new UltraLabel();
            this.ultraLabel5 = new UltraLabel();
            this.ultraLabel6 = new UltraLabel();
            this.ultraButtonOk = new UltraButton();
            this.udTemperature.BeginInit();
            this.udTemperatureOutside.BeginInit();
            this.udLeT_Temp.BeginInit();
            base.SuspendLayout();
            manager.ApplyResources(appearance, "Appearance");
            manager.ApplyResources(appearance.FontData, "FontData");
            appearance.ForceApplyResources = (string)null;
            this.ultraLabelHead.Appearance = appearance;
            manager.ApplyResources(this.ultraLabelHead, "ultraLabelHead");
            this.ultraLabelHead.Name = "ultraLabelHead";
            this.udTemperature.BackColor = System.Drawing.Color.Transparent;
            this.udTemperature.DecimalPlaces = 3;
            this.udTemperature.Editable = false;
            manager.ApplyResources(this.udTemperature, "udTemperature");
            this.udTemperature.LabelWidth = 40;
            this.udTemperature.MaxValue = 10000.0;
            this.udTemperature.MinValue = -10000.0;
            this.udTemperature.Name = "udTemperature";
            this.udTemperature.Value = 1.0;
            manager.ApplyResources(appearance2, "appearance2");
            manager.ApplyResources(appearance2.FontData, "FontData2");
            appearance2.ForceApplyResources = (string)null;
            this.ultraLabelIntS_Temperature.Appearance = appearance2;
            manager.ApplyResources(this.ultraLabelIntS_Temperature, "ultraLabelIntS_Temperature");
            this.ultraLabelIntS_Temperature.Name = "ultraLabelIntS_Temperature";
            this.udTemperatureOutside.BackColor = System.Drawing.Color.Transparent;
            this.udTemperatureOutside.DecimalPlaces = 3;
            this.udTemperatureOutside.LabelWidth = 40;
            manager.ApplyResources(this.udTemperatureOutside, "udTemperatureOutside");
            this.udTemperatureOutside.MaxValue = 10000.0;
            this.udTemperatureOutside.MinValue = -10000.0;
            this.udTemperatureOutside.Name = "udTemperatureOutside";
            this.udTemperatureOutside.Value = 1.0;
            this.udTemperatureOutside.ValueChanged += new EventHandler(this.cb_ValueChanged);
            manager.ApplyResources(appearance3, "appearance3");
            manager.ApplyResources(appearance3.FontData, "ultraLabelOut_TemperatureFontData");
            appearance3.ForceApplyResources = (string)null;
            this.ultraLabelOut_Temperature.Appearance = appearance3;
            manager.ApplyResources(this.ultraLabelOut_Temperature, "ultraLabelOut_Temperature");
            this.ultraLabelOut_Temperature.Name = "ultraLabelOut_Temperature";
            this.udLeT_Temp.BackColor = System.Drawing.Color.Transparent;
            this.udLeT_Temp.DecimalPlaces = 3;
            this.udLeT_Temp.LabelWidth = 40;
            manager.ApplyResources(this.udLeT_Temp, "udLeT_Temp");
            this.udLeT_Temp.MaxValue = 10000.0;
            this.udLeT_Temp.MinValue = -10000.0;
            this.udLeT_Temp.Name = "udLeT_Temp";
            this.udLeT_Temp.Value = 1.0;
            this.udLeT_Temp.ValueChanged += new EventHandler(this.cb_ValueChanged);
            manager.ApplyResources(appearance4, "appearance4");
            manager.ApplyResources(appearance4.FontData, "FontData3");
            appearance4.ForceApplyResources = (string)null;
            this.ultraLabelClimatic_Temperature.Appearance = appearance4;
            manager.ApplyResources(this.ultraLabelClimatic_Temperature, "ultraLabelClimatic_Temperature");
            this.ultraLabelClimatic_Temperature.Name = "ultraLabelClimatic_Temperature";
            manager.ApplyResources(appearance5, "appearance5");
            manager.ApplyResources(appearance5.FontData, "FontData5");
            appearance5.ForceApplyResources = (string)null;
            this.ultraLabel5.Appearance = appearance5;
            manager.ApplyResources(this.ultraLabel5, "ultraLabel5");
            this.ultraLabel5.Name = "ultraLabel5";
            manager.ApplyResources(appearance6, "appearance6");
            manager.ApplyResources(appearance6.FontData, "appearance6FontData");
            appearance6.ForceApplyResources = (string)null;
            this.ultraLabel6.Appearance = appearance6;
            manager.ApplyResources(this.ultraLabel6, "ultraLabel6");
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraButtonOk.DialogResult = DialogResult.OK;
            manager.ApplyResources(this.ultraButtonOk, "ultraButtonOk");
            this.ultraButtonOk.Name = "ultraButtonOk";
            manager.ApplyResources(this, "$this");
            base.AutoScaleMode = AutoScaleMode.Font;
            base.Controls.Add(this.ultraButtonOk);
            base.Controls.Add(this.ultraLabelHead);
            base.Controls.Add(this.udTemperature);
            base.Controls.Add(this.ultraLabelIntS_Temperature);
            base.Controls.Add(this.udTemperatureOutside);
            base.Controls.Add(this.ultraLabelOut_Temperature);
            base.Controls.Add(this.udLeT_Temp);
            base.Controls.Add(this.ultraLabelClimatic_Temperature);
            base.Controls.Add(this.ultraLabel5);
            base.Controls.Add(this.ultraLabel6);
            base.MaximizeBox = false;
            base.MinimizeBox = false;
            this.Name = "Form1";
            base.ShowIcon = false;
            base.Load += new EventHandler(this.Form1_Load);
            this.udTemperature.EndInit();
            this.udTemperatureOutside.EndInit();
            this.udLeT_Temp.EndInit();
            base.ResumeLayout(false);
        }

        private void UpdateValues()
        {
            if (!this.bLoading)
            {
                this.bLoading = true;
                try
                {
                    this.udLeT_Temp.Value = this.detailProps.CalcClimaticOutsideTemperature;
                    this.udTemperatureOutside.Value = this.detailProps.CalcClimaticInsideTemperature;
                    // The read-only editor shows the same difference that is stored as
                    // CalcPsiDeltaTemValue, recomputed from the editors after they take the stored
                    // values.
                    this.udTemperature.Value = this.udTemperatureOutside.Value - this.udLeT_Temp.Value;
                }
                catch
                {
                }
                finally
                {
                    // Cleared in finally so that a failed assignment does not leave later edits
                    // ignored.
                    this.bLoading = false;
                }
            }
        }

        public PsiDetailProperties PsiDetailProps
        {
            get
            {
                return this.detailProps;
            }
        }
    }
}
