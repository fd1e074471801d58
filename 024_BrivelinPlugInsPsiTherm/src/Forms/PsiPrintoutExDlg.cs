/*
 * Dialog panel for printout options. It exposes a top border value, a scale-dependence flag and a
 * pixel width and height as properties that read and write its controls directly, so callers set
 * them before showing the dialog and read them back afterwards. The only event it wires is the
 * options button, which hands the details given to the constructor to a picture-setting controller
 * that shows its own dialog. InitializeComponent builds the controls, applies localized resources
 * and fixes the ranges: both pixel boxes take 50 to 9999, and the border box has a maximum of
 * 9999.
 */
using System;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.CyCore;
using Brivelin.PlugIns.PsiTherm.Mesh;
using Brivelin.PlugIns.PsiTherm.Printout;
using DraraLio.FVM;
using System.Windows.Forms;

namespace Brivelin.PlugIns.PsiTherm.Forms
{
    public class PsiPrintoutExDlg : Brivelin.CyGUI.Base.CyDialog
    {
        /// <summary>
        /// Set only by the second constructor; with the parameterless one it stays null and is
        /// passed on as null to the settings controller.
        /// </summary>
        PsiDetailProperties detailProperties;

        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Initial definition
        /// </summary>
        public PsiPrintoutExDlg()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Save the given details
        /// </summary>
        /// <param name="detailProperties"></param>
        public PsiPrintoutExDlg(PsiDetailProperties detailProperties)
        {
            InitializeComponent();
            this.detailProperties = detailProperties;
        }

        /// <summary>
        /// Setter/getter for the top border value
        /// </summary>
        public double PrintBorderTop
        {
            // Reads and writes the control's value with no copy kept here, so the property always
            // reflects what is currently in the box.
            get { return this.numBorderTop.Value; }
            set { numBorderTop.Value = value; }
        }

        /// <summary>
        /// Setter/getter for depended scale flag
        /// </summary>
        public bool PrintDependedFromScale
        {
            get { return chkPrintScaleDependend.Checked; }
            set { chkPrintScaleDependend.Checked = value; }
        }

        /// <summary>
        /// Setter/getter for print width in pixel
        /// </summary>
        public int PrintPixelWidth1
        {
            // The cast truncates toward zero, so a box value of 120.7 reads back as 120; the
            // designer limits this box to 50 through 9999.
            get { return (int)numPixelWidth1.Value; }
            set { numPixelWidth1.Value = (double)value; }
        }

        /// <summary>
        /// Setter/getter for print height in pixel
        /// </summary>
        public int PrintPixelHeight1
        {
            get { return (int)numPixelHeight1.Value; }
            set { numPixelHeight1.Value = (double)value; }
        }

        /// <summary>
        /// Click event handler
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnEditOptions_Click(object sender, EventArgs e)
        {
            // A new controller is built on every click around the same detailProperties instance.
            PictureSettingPropertyController propertyController = new PictureSettingPropertyController(detailProperties);
            propertyController.ShowSettingsDialog();
        }

        /// <summary>
        /// Dispose objects
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            // Child components are released only on explicit disposal, not on the finalizer path.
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
        /// Initial definitions
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PsiPrintoutExDlg));
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.numPixelHeight1 = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.numPixelWidth1 = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.numBorderTop = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.chkPrintScaleDependend = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.btnEditOptions = new Infragistics.Win.Misc.UltraButton();
            this.ultraGroupBox3 = new Infragistics.Win.Misc.UltraGroupBox();
            ((System.ComponentModel.ISupportInitialize)(this.numBorderTop)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkPrintScaleDependend)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.ultraGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
            this.ultraGroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numPixelHeight1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numPixelWidth1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox3)).BeginInit();
            this.ultraGroupBox3.SuspendLayout();
            this.SuspendLayout();
            // 
            // ultraGroupBox2
            // 
            this.ultraGroupBox2.Controls.Add(this.ultraLabel2);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel3);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel4);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel1);
            this.ultraGroupBox2.Controls.Add(this.numPixelHeight1);
            this.ultraGroupBox2.Controls.Add(this.numPixelWidth1);
            resources.ApplyResources(this.ultraGroupBox2, "ultraGroupBox2");
            this.ultraGroupBox2.Name = "ultraGroupBox2";
            this.ultraGroupBox2.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007;
            // 
            // ultraLabel1
            // 
            appearance4.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance4, "appearance4");
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            appearance4.ForceApplyResources = "";
            this.ultraLabel1.Appearance = appearance4;
            resources.ApplyResources(this.ultraLabel1, "ultraLabel1");
            this.ultraLabel1.Name = "ultraLabel1";
            // 
            // ultraLabel2
            // 
            appearance5.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance5, "appearance5");
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            appearance5.ForceApplyResources = "";
            this.ultraLabel2.Appearance = appearance5;
            resources.ApplyResources(this.ultraLabel2, "ultraLabel2");
            this.ultraLabel2.Name = "ultraLabel2";
            // 
            // ultraLabel3
            // 
            appearance16.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance16, "appearance16");
            resources.ApplyResources(appearance16.FontData, "appearance16.FontData");
            appearance16.ForceApplyResources = "";
            this.ultraLabel3.Appearance = appearance16;
            resources.ApplyResources(this.ultraLabel3, "ultraLabel3");
            this.ultraLabel3.Name = "ultraLabel3";
            // 
            // ultraLabel4
            // 
            appearance6.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance6, "appearance6");
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            appearance6.ForceApplyResources = "";
            this.ultraLabel4.Appearance = appearance6;
            resources.ApplyResources(this.ultraLabel4, "ultraLabel4");
            this.ultraLabel4.Name = "ultraLabel4";
            // 
            // numPixelHeight1
            // 
            this.numPixelHeight1.BackColor = System.Drawing.Color.Transparent;
            this.numPixelHeight1.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Common;
            this.numPixelHeight1.LabelWidth = 40;
            resources.ApplyResources(this.numPixelHeight1, "numPixelHeight1");
            this.numPixelHeight1.MaxValue = 9999D;
            this.numPixelHeight1.MinValue = 50D;
            this.numPixelHeight1.Name = "numPixelHeight1";
            this.numPixelHeight1.Value = 50F;
            // 
            // numPixelWidth1
            // 
            this.numPixelWidth1.BackColor = System.Drawing.Color.Transparent;
            this.numPixelWidth1.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Common;
            this.numPixelWidth1.LabelWidth = 40;
            resources.ApplyResources(this.numPixelWidth1, "numPixelWidth1");
            this.numPixelWidth1.MaxValue = 9999D;
            this.numPixelWidth1.MinValue = 50D;
            this.numPixelWidth1.Name = "numPixelWidth1";
            this.numPixelWidth1.Value = 50F;
            // 
            // numBorderTop
            // 
            this.numBorderTop.BackColor = System.Drawing.Color.Transparent;
            this.numBorderTop.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Common;
            this.numBorderTop.LabelWidth = 40;
            resources.ApplyResources(this.numBorderTop, "numBorderTop");
            this.numBorderTop.MaxValue = 9999D;
            this.numBorderTop.Name = "numBorderTop";
            this.numBorderTop.Value = 1F;
            this.numBorderTop.ValueType = Brivelin.CyGUI.Controls.NumericValueType.MentionedToMinValue;
            // 
            // chkPrintScaleDependend
            // 
            appearance7.BackColor = System.Drawing.Color.Transparent;
            appearance7.BackColor2 = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            resources.ApplyResources(appearance7, "appearance7");
            appearance7.ForceApplyResources = "";
            this.chkPrintScaleDependend.Appearance = appearance7;
            this.chkPrintScaleDependend.BackColor = System.Drawing.Color.Transparent;
            this.chkPrintScaleDependend.BackColorInternal = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.chkPrintScaleDependend, "chkPrintScaleDependend");
            this.chkPrintScaleDependend.Name = "chkPrintScaleDependend";
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.Controls.Add(this.chkPrintScaleDependend);
            this.ultraGroupBox1.Controls.Add(this.numBorderTop);
            resources.ApplyResources(this.ultraGroupBox1, "ultraGroupBox1");
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            this.ultraGroupBox1.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007;
            // 
            // btnEditOptions
            // 
            resources.ApplyResources(this.btnEditOptions, "btnEditOptions");
            this.btnEditOptions.Name = "btnEditOptions";
            this.btnEditOptions.Click += new System.EventHandler(this.btnEditOptions_Click);
            // 
            // ultraGroupBox3
            // 
            this.ultraGroupBox3.Controls.Add(this.btnEditOptions);
            resources.ApplyResources(this.ultraGroupBox3, "ultraGroupBox3");
            this.ultraGroupBox3.Name = "ultraGroupBox3";
            this.ultraGroupBox3.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2007;
            // 
            // PsiPrintoutExDlg
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ultraGroupBox3);
            this.Controls.Add(this.ultraGroupBox2);
            this.Controls.Add(this.ultraGroupBox1);
            this.Name = "PsiPrintoutExDlg";
            ((System.ComponentModel.ISupportInitialize)(this.numBorderTop)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkPrintScaleDependend)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ultraGroupBox1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
            this.ultraGroupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numPixelHeight1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numPixelWidth1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox3)).EndInit();
            this.ultraGroupBox3.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private Brivelin.AECPlus.Tools.BatiNumericBox numBorderTop;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkPrintScaleDependend;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private Brivelin.AECPlus.Tools.BatiNumericBox numPixelHeight1;
        private Brivelin.AECPlus.Tools.BatiNumericBox numPixelWidth1;
        private Infragistics.Win.Misc.UltraLabel ultraLabel2;
        private Infragistics.Win.Misc.UltraLabel ultraLabel3;
        private Infragistics.Win.Misc.UltraLabel ultraLabel4;
        private Infragistics.Win.Misc.UltraButton btnEditOptions;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox3;

    }

}
