using System;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinTabControl;
using Brivelin.CyGUI.Controls;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using System.ComponentModel;
using Infragistics.Win;
using Brivelin.CyCore;

namespace Brivelin.PlugIns.PsiTherm3D.Forms
{
	/// <summary>
	/// Summary description for PsiPrintoutDlg.
	/// </summary>
	public class PsiPrintoutDlg3D : System.Windows.Forms.Form
	{
        #region private

        private bool m_bContinuePrint;
		private System.ComponentModel.IContainer components;
        private UltraCheckEditor cbPrintData;
        private UltraCheckEditor cbPrintProtocol;
        private UltraGroupBox groupBox2;
        private UltraGroupBox groupBox3;
        private UltraLabel labelStartNumber;
        private UltraLabel labelPrintPageUnit;
        private UltraButton btnOk;
        private NumericEditor numStartNumber;
        private UltraTextEditor textEditor1;

        #endregion

		public PsiPrintoutDlg3D()
		{
			InitializeComponent();
		}

        #region Button Event

        private void OnOk(object sender, EventArgs e)
        {
            this.m_bContinuePrint = true;
            this.Close();
        }

        #endregion

        #region Public Properties

        public bool ContinueToPrint { get { return m_bContinuePrint; } }

        public bool PrintWithDataSheet 
        {
            get { return this.cbPrintData.Checked; }
            set { this.cbPrintData.Checked= value; } 
        }

        public bool PrintWithInputData 
        {
            get { return false; }
            set {  ; }
        }

        public bool PrintWithCalcProtocol 
        {
            get { return this.cbPrintProtocol.Checked; }
            set { this.cbPrintProtocol.Checked = value; }
        }

        public int PrintStartNumber
        {
            get { return (int)this.numStartNumber.Value; }
            set { this.numStartNumber.Value = value ; }
        }

        public string PrintPageUnitText
        {
            get { return (string)this.textEditor1.Value; }
            set { this.textEditor1.Value = value; }
        }
            

        #endregion


        #region Overrides

        /// <summary>
        /// Clean up any resources being used.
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

        #endregion
        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PsiPrintoutDlg3D));
            Infragistics.Win.Appearance appearance126 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance125 = new Infragistics.Win.Appearance();
            this.cbPrintData = new UltraCheckEditor();
            this.cbPrintProtocol = new UltraCheckEditor();
            this.groupBox2 = new UltraGroupBox();
            this.groupBox3 = new UltraGroupBox();
            this.textEditor1 = new UltraTextEditor();
            this.numStartNumber = new NumericEditor();
            this.labelPrintPageUnit = new UltraLabel();
            this.labelStartNumber = new UltraLabel();
            this.btnOk = new UltraButton();
            ((ISupportInitialize)(this.cbPrintData)).BeginInit();
            ((ISupportInitialize)(this.cbPrintProtocol)).BeginInit();
            ((ISupportInitialize)(this.groupBox2)).BeginInit();
            this.groupBox2.SuspendLayout();
            ((ISupportInitialize)(this.groupBox3)).BeginInit();
            this.groupBox3.SuspendLayout();
            ((ISupportInitialize)(this.textEditor1)).BeginInit();
            ((ISupportInitialize)(this.numStartNumber)).BeginInit();
            this.SuspendLayout();
            // 
            // cbPrintData
            // 
            resources.ApplyResources(this.cbPrintData, "cbPrintData");
            this.cbPrintData.Name = "cbPrintData";
            // 
            // cbPrintProtocol
            // 
            resources.ApplyResources(this.cbPrintProtocol, "cbPrintProtocol");
            this.cbPrintProtocol.Name = "cbPrintProtocol";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.cbPrintData);
            this.groupBox2.Controls.Add(this.cbPrintProtocol);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.textEditor1);
            this.groupBox3.Controls.Add(this.numStartNumber);
            this.groupBox3.Controls.Add(this.labelPrintPageUnit);
            this.groupBox3.Controls.Add(this.labelStartNumber);
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Name = "groupBox3";
            // 
            // textEditor1
            // 
            resources.ApplyResources(this.textEditor1, "textEditor1");
            this.textEditor1.Name = "textEditor1";
            // 
            // numStartNumber
            // 
            this.numStartNumber.BackColor = System.Drawing.Color.Transparent;
            this.numStartNumber.DecimalPlaces = 0;
            this.numStartNumber.LabelWidth = 40;
            resources.ApplyResources(this.numStartNumber, "numStartNumber");
            this.numStartNumber.MaxValue = 1999D;
            this.numStartNumber.Name = "numStartNumber";
            this.numStartNumber.Value = 1D;
            // 
            // labelPrintPageUnit
            // 
            resources.ApplyResources(appearance126, "appearance126");
            resources.ApplyResources(appearance126.FontData, "appearance126.FontData");
            appearance126.ForceApplyResources = "";
            this.labelPrintPageUnit.Appearance = appearance126;
            resources.ApplyResources(this.labelPrintPageUnit, "labelPrintPageUnit");
            this.labelPrintPageUnit.Name = "labelPrintPageUnit";
            // 
            // labelStartNumber
            // 
            resources.ApplyResources(appearance125, "appearance125");
            resources.ApplyResources(appearance125.FontData, "appearance125.FontData");
            appearance125.ForceApplyResources = "";
            this.labelStartNumber.Appearance = appearance125;
            resources.ApplyResources(this.labelStartNumber, "labelStartNumber");
            this.labelStartNumber.Name = "labelStartNumber";
            // 
            // btnOk
            // 
            resources.ApplyResources(this.btnOk, "btnOk");
            this.btnOk.Name = "btnOk";
            this.btnOk.Click += new System.EventHandler(this.OnOk);
            // 
            // PsiPrintoutDlg3D
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnOk);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox2);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "PsiPrintoutDlg3D";
            this.ShowIcon = false;
            ((ISupportInitialize)(this.cbPrintData)).EndInit();
            ((ISupportInitialize)(this.cbPrintProtocol)).EndInit();
            ((ISupportInitialize)(this.groupBox2)).EndInit();
            this.groupBox2.ResumeLayout(false);
            ((ISupportInitialize)(this.groupBox3)).EndInit();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            ((ISupportInitialize)(this.textEditor1)).EndInit();
            ((ISupportInitialize)(this.numStartNumber)).EndInit();
            this.ResumeLayout(false);

		}

        #endregion

    }
}
