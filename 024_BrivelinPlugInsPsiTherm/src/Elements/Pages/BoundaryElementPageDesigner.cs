/*
 * Declares the controls of BoundaryElementPage and builds its fixed layout: four group boxes
 * stacked down the page, holding the name, colour and table choice, the two pairs of numeric value
 * boxes, and the lettering options. It wires the combo box, the three buttons and the Load event
 * to the handlers in the other half of the class. Both value group boxes start hidden until
 * UpdateDialogData shows them.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Brivelin.CyGUI.Controls;
using Brivelin.AECPlus.Tools;


namespace Brivelin.PlugIns.PsiTherm.Elements.Pages
{
	/// <summary>
	/// Zusammenfassung für BoundaryElementPage.
	/// </summary>
    public partial class BoundaryElementPage
    {
        /// <summary>
        /// Owns toolTip1, which is created with this container, so Dispose releases it here.
        /// </summary>
        private IContainer components;

        private UltraGroupBox ultraGroupBox3;
        /// <summary>
        /// Bound to props.Data.psiTemp; UpdateDialogData makes it read-only when FactorFx is below
        /// 0.99999.
        /// </summary>
        private BatiNumericBox batiNumericBox3;
        private UltraGroupBox ultraGroupBox1;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
        private Infragistics.Win.Misc.UltraLabel ultraLabel18;
        private Infragistics.Win.Misc.UltraButton ultraButton1;
        private Infragistics.Win.Misc.UltraLabel colorLabel;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private Infragistics.Win.Misc.UltraLabel ultraLabel15;
        private Infragistics.Win.Misc.UltraLabel ultraLabel16;
        private BatiNumericBox batiNumericBox1;
        private BatiNumericBox batiNumericBox2;
        private BatiNumericBox batiNumericBox4;
        private Infragistics.Win.Misc.UltraLabel ultraLabel20;
        private UltraTextEditor textBox5;
        private Infragistics.Win.Misc.UltraLabel ultraLabel22;
        /// <summary>
        /// Its items must stay index-aligned with the list field filled in OnInitDialogPage.
        /// </summary>
        private ComboBox comboBox1;
        private ColorDialog colorDialog1;
        private UltraButton ultraButton4;
        private UltraCheckEditor ultraCheckEditor1;
        private UltraButton ultraButton3;
        private UltraGroupBox ultraGroupBox4;

        private ToolTip toolTip1;
        private UltraCheckEditor ultraCheckEditor2;

        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Components are released only on an explicit Dispose, not during finalization; the
            // base call always runs.
            if (disposing)
            {
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Vom Komponenten-Designer generierter Code
        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung. 
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BoundaryElementPage));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraCheckEditor2 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.comboBox1 = new System.Windows.Forms.ComboBox();
            this.textBox5 = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.ultraButton1 = new Infragistics.Win.Misc.UltraButton();
            this.colorLabel = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel22 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel18 = new Infragistics.Win.Misc.UltraLabel();
            this.batiNumericBox3 = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraButton4 = new Infragistics.Win.Misc.UltraButton();
            this.batiNumericBox2 = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.ultraLabel20 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraGroupBox3 = new Infragistics.Win.Misc.UltraGroupBox();
            this.batiNumericBox4 = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.batiNumericBox1 = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.ultraLabel15 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel16 = new Infragistics.Win.Misc.UltraLabel();
            this.colorDialog1 = new System.Windows.Forms.ColorDialog();
            this.ultraCheckEditor1 = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ultraButton3 = new Infragistics.Win.Misc.UltraButton();
            this.ultraGroupBox4 = new Infragistics.Win.Misc.UltraGroupBox();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.ultraGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditor2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textBox5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.batiNumericBox3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
            this.ultraGroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.batiNumericBox2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox3)).BeginInit();
            this.ultraGroupBox3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.batiNumericBox4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.batiNumericBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditor1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox4)).BeginInit();
            this.ultraGroupBox4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.Controls.Add(this.ultraCheckEditor2);
            this.ultraGroupBox1.Controls.Add(this.comboBox1);
            this.ultraGroupBox1.Controls.Add(this.textBox5);
            this.ultraGroupBox1.Controls.Add(this.ultraButton1);
            this.ultraGroupBox1.Controls.Add(this.colorLabel);
            this.ultraGroupBox1.Controls.Add(this.ultraLabel22);
            this.ultraGroupBox1.Controls.Add(this.ultraLabel18);
            this.ultraGroupBox1.Location = new System.Drawing.Point(8, 8);
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            this.ultraGroupBox1.Size = new System.Drawing.Size(656, 128);
            this.ultraGroupBox1.TabIndex = 3;
            this.ultraGroupBox1.Text = "BOUNDARY";
            // 
            // ultraCheckEditor2
            // 
            this.ultraCheckEditor2.BackColor = System.Drawing.Color.Transparent;
            this.ultraCheckEditor2.BackColorInternal = System.Drawing.Color.Transparent;
            this.ultraCheckEditor2.Location = new System.Drawing.Point(32, 104);
            this.ultraCheckEditor2.Name = "ultraCheckEditor2";
            this.ultraCheckEditor2.Size = new System.Drawing.Size(232, 16);
            this.ultraCheckEditor2.TabIndex = 11;
            this.ultraCheckEditor2.Text = "Berücksichtigung elastischer Faktoren";
            this.toolTip1.SetToolTip(this.ultraCheckEditor2, "Bei dieser Option können Sie die Temperaturen nach automatischer Korrektur durch " +
        "elastische Littera macht automatisch mittereffektive Faktoren");
            // 
            // comboBox1
            // 
            this.comboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBox1.FormattingEnabled = true;
            this.comboBox1.Location = new System.Drawing.Point(177, 72);
            this.comboBox1.Name = "comboBox1";
            this.comboBox1.Size = new System.Drawing.Size(461, 21);
            this.comboBox1.TabIndex = 6;
            this.comboBox1.SelectedIndexChanged += new System.EventHandler(this.comboBox1_SelectedIndexChanged);
            // 
            // textBox5
            // 
            this.textBox5.Location = new System.Drawing.Point(177, 48);
            this.textBox5.Name = "textBox5";
            this.textBox5.Size = new System.Drawing.Size(144, 21);
            this.textBox5.TabIndex = 5;
            this.textBox5.Text = "Randbedingung";
            // 
            // ultraButton1
            // 
            this.ultraButton1.Location = new System.Drawing.Point(177, 16);
            this.ultraButton1.Name = "ultraButton1";
            this.ultraButton1.Size = new System.Drawing.Size(56, 24);
            this.ultraButton1.TabIndex = 4;
            this.ultraButton1.Text = "Farbe";
            this.ultraButton1.Click += new System.EventHandler(this.ultraButton1_Click);
            // 
            // colorLabel
            // 
            appearance2.BackColor = System.Drawing.Color.White;
            this.colorLabel.Appearance = appearance2;
            this.colorLabel.Location = new System.Drawing.Point(240, 16);
            this.colorLabel.Name = "colorLabel";
            this.colorLabel.Size = new System.Drawing.Size(40, 24);
            this.colorLabel.TabIndex = 3;
            // 
            // ultraLabel22
            // 
            appearance4.TextHAlignAsString = "Right";
            appearance4.TextVAlignAsString = "Middle";
            this.ultraLabel22.Appearance = appearance4;
            this.ultraLabel22.Location = new System.Drawing.Point(56, 72);
            this.ultraLabel22.Name = "ultraLabel22";
            this.ultraLabel22.Size = new System.Drawing.Size(120, 24);
            this.ultraLabel22.TabIndex = 2;
            this.ultraLabel22.Text = "Beschriftung";
            // 
            // ultraLabel18
            // 
            appearance3.TextHAlignAsString = "Right";
            appearance3.TextVAlignAsString = "Middle";
            this.ultraLabel18.Appearance = appearance3;
            this.ultraLabel18.Location = new System.Drawing.Point(56, 48);
            this.ultraLabel18.Name = "ultraLabel18";
            this.ultraLabel18.Size = new System.Drawing.Size(120, 24);
            this.ultraLabel18.TabIndex = 0;
            this.ultraLabel18.Text = "Name";
            // 
            // batiNumericBox3
            // 
            this.batiNumericBox3.BackColor = System.Drawing.Color.Transparent;
            this.batiNumericBox3.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Temperature;
            this.batiNumericBox3.DecimalPlaces = 3;
            this.batiNumericBox3.Location = new System.Drawing.Point(176, 48);
            this.batiNumericBox3.Size = new System.Drawing.Size(128, 24);
            this.batiNumericBox3.TabIndex = 3;
            this.batiNumericBox3.LabelWidth = 40;
            this.batiNumericBox3.MaxValue = 9999;
            this.batiNumericBox3.MinValue = -9999;
            this.batiNumericBox3.Name = "batiNumericBox3";
            this.batiNumericBox3.Value = 1;
            // 
            // ultraGroupBox2
            // 
            this.ultraGroupBox2.Controls.Add(this.ultraButton4);
            this.ultraGroupBox2.Controls.Add(this.batiNumericBox2);
            this.ultraGroupBox2.Controls.Add(this.batiNumericBox3);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel20);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel1);
            this.ultraGroupBox2.Location = new System.Drawing.Point(8, 144);
            this.ultraGroupBox2.Name = "ultraGroupBox2";
            this.ultraGroupBox2.Size = new System.Drawing.Size(656, 88);
            this.ultraGroupBox2.TabIndex = 0;
            this.ultraGroupBox2.Text = "PSI  FOR  00000";
            this.ultraGroupBox2.Visible = false;
            // 
            // ultraButton4
            // 
            this.ultraButton4.Location = new System.Drawing.Point(432, 48);
            this.ultraButton4.Name = "ultraButton4";
            this.ultraButton4.Size = new System.Drawing.Size(192, 24);
            this.ultraButton4.TabIndex = 5;
            this.ultraButton4.Text = "Temperatur anpassen ...";
            this.toolTip1.SetToolTip(this.ultraButton4, resources.GetString("ultraButton4.ToolTip"));
            this.ultraButton4.Click += new System.EventHandler(this.ultraButton4_Click);
            // 
            // batiNumericBox2
            // 
            this.batiNumericBox2.BackColor = System.Drawing.Color.Transparent;
            this.batiNumericBox2.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Temperature;
            this.batiNumericBox2.DecimalPlaces = 5;
            this.batiNumericBox2.Location = new System.Drawing.Point(176, 24);
            this.batiNumericBox2.Size = new System.Drawing.Size(128, 24);
            this.batiNumericBox2.TabIndex = 1;
            this.batiNumericBox2.LabelWidth = 40;
            this.batiNumericBox2.MaxValue = 9999;
            this.batiNumericBox2.MinValue = -9999;
            this.batiNumericBox2.Name = "batiNumericBox2";
            this.batiNumericBox2.Value = 1;
            // 
            // ultraLabel20
            // 
            appearance5.TextHAlignAsString = "Left";
            appearance5.TextVAlignAsString = "Middle";
            this.ultraLabel20.Appearance = appearance5;
            this.ultraLabel20.Location = new System.Drawing.Point(304, 48);
            this.ultraLabel20.Name = "ultraLabel20";
            this.ultraLabel20.Size = new System.Drawing.Size(120, 24);
            this.ultraLabel20.TabIndex = 2;
            this.ultraLabel20.Text = "K";
            // 
            // ultraLabel1
            // 
            appearance6.TextHAlignAsString = "Left";
            appearance6.TextVAlignAsString = "Middle";
            this.ultraLabel1.Appearance = appearance6;
            this.ultraLabel1.Location = new System.Drawing.Point(16, 48);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(144, 24);
            this.ultraLabel1.TabIndex = 0;
            this.ultraLabel1.Text = "Linearer Temperaturfaktor:";
            // 
            // ultraGroupBox3
            // 
            this.ultraGroupBox3.Controls.Add(this.batiNumericBox4);
            this.ultraGroupBox3.Controls.Add(this.batiNumericBox1);
            this.ultraGroupBox3.Controls.Add(this.ultraLabel15);
            this.ultraGroupBox3.Controls.Add(this.ultraLabel16);
            this.ultraGroupBox3.Location = new System.Drawing.Point(8, 232);
            this.ultraGroupBox3.Name = "ultraGroupBox3";
            this.ultraGroupBox3.Size = new System.Drawing.Size(656, 80);
            this.ultraGroupBox3.TabIndex = 1;
            this.ultraGroupBox3.Text = "PSI FOR  00000";
            this.ultraGroupBox3.Visible = false;
            // 
            // batiNumericBox4
            // 
            this.batiNumericBox4.BackColor = System.Drawing.Color.Transparent;
            this.batiNumericBox4.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Temperature;
            this.batiNumericBox4.DecimalPlaces = 5;
            this.batiNumericBox4.Location = new System.Drawing.Point(176, 48);
            this.batiNumericBox4.Size = new System.Drawing.Size(96, 24);
            this.batiNumericBox4.TabIndex = 3;
            this.batiNumericBox4.LabelWidth = 40;
            this.batiNumericBox4.MaxValue = 9999;
            this.batiNumericBox4.MinValue = -9999;
            this.batiNumericBox4.Name = "batiNumericBox4";
            this.batiNumericBox4.Value = 1;
            // 
            // batiNumericBox1
            // 
            this.batiNumericBox1.BackColor = System.Drawing.Color.Transparent;
            this.batiNumericBox1.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Temperature;
            this.batiNumericBox1.DecimalPlaces = 3;
            this.batiNumericBox1.Location = new System.Drawing.Point(176, 24);
            this.batiNumericBox1.Size = new System.Drawing.Size(96, 24);
            this.batiNumericBox1.TabIndex = 1;
            this.batiNumericBox1.LabelWidth = 40;
            this.batiNumericBox1.MaxValue = 9999;
            this.batiNumericBox1.MinValue = -9999;
            this.batiNumericBox1.Name = "batiNumericBox1";
            this.batiNumericBox1.Value = 1;
            // 
            // ultraLabel15
            // 
            appearance7.TextHAlignAsString = "Left";
            appearance7.TextVAlignAsString = "Middle";
            this.ultraLabel15.Appearance = appearance7;
            this.ultraLabel15.Location = new System.Drawing.Point(280, 48);
            this.ultraLabel15.Name = "ultraLabel15";
            this.ultraLabel15.Size = new System.Drawing.Size(120, 24);
            this.ultraLabel15.TabIndex = 2;
            this.ultraLabel15.Text = "K/(W/(m*K))";
            // 
            // ultraLabel16
            // 
            appearance1.TextHAlignAsString = "Left";
            appearance1.TextVAlignAsString = "Middle";
            this.ultraLabel16.Appearance = appearance1;
            this.ultraLabel16.Location = new System.Drawing.Point(16, 48);
            this.ultraLabel16.Name = "ultraLabel16";
            this.ultraLabel16.Size = new System.Drawing.Size(144, 24);
            this.ultraLabel16.TabIndex = 0;
            this.ultraLabel16.Text = "Oberflächenwiderstand:";
            // 
            // ultraCheckEditor1
            // 
            this.ultraCheckEditor1.BackColor = System.Drawing.Color.Transparent;
            this.ultraCheckEditor1.BackColorInternal = System.Drawing.Color.Transparent;
            this.ultraCheckEditor1.Location = new System.Drawing.Point(24, 48);
            this.ultraCheckEditor1.Name = "ultraCheckEditor1";
            this.ultraCheckEditor1.Size = new System.Drawing.Size(296, 24);
            this.ultraCheckEditor1.TabIndex = 1;
            this.ultraCheckEditor1.Text = "Benutzerdefinierte Beschriftung wird originalgetreu eingelesen";
            // 
            // ultraButton3
            // 
            this.ultraButton3.Location = new System.Drawing.Point(232, 24);
            this.ultraButton3.Name = "ultraButton3";
            this.ultraButton3.Size = new System.Drawing.Size(184, 23);
            this.ultraButton3.TabIndex = 0;
            this.ultraButton3.Text = "Erweiterte Einstellungen ...";
            this.ultraButton3.Click += new System.EventHandler(this.ultraButton3_Click);
            // 
            // ultraGroupBox4
            // 
            this.ultraGroupBox4.Controls.Add(this.ultraCheckEditor1);
            this.ultraGroupBox4.Controls.Add(this.ultraButton3);
            this.ultraGroupBox4.Location = new System.Drawing.Point(8, 320);
            this.ultraGroupBox4.Name = "ultraGroupBox4";
            this.ultraGroupBox4.Size = new System.Drawing.Size(656, 72);
            this.ultraGroupBox4.TabIndex = 3;
            this.ultraGroupBox4.Text = "Erweitert";
            // 
            // toolTip1
            // 
            this.toolTip1.AutoPopDelay = 8000;
            this.toolTip1.InitialDelay = 500;
            this.toolTip1.IsBalloon = true;
            this.toolTip1.ReshowDelay = 100;
            // 
            // BoundaryElementPage
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(672, 406);
            this.Controls.Add(this.ultraGroupBox4);
            this.Controls.Add(this.ultraGroupBox3);
            this.Controls.Add(this.ultraGroupBox2);
            this.Controls.Add(this.ultraGroupBox1);
            this.Name = "BoundaryElementPage";
            this.Load += new System.EventHandler(this.BoundaryElementPage_Load);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ultraGroupBox1.ResumeLayout(false);
            this.ultraGroupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditor2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textBox5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.batiNumericBox3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
            this.ultraGroupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.batiNumericBox2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox3)).EndInit();
            this.ultraGroupBox3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.batiNumericBox4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.batiNumericBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraCheckEditor1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox4)).EndInit();
            this.ultraGroupBox4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
