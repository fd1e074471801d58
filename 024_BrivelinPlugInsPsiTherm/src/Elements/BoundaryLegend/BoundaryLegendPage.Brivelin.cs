/*
 * Provides a dialog page that shows and edits the layout values of a BoundaryLegendProperties
 * object through seven numeric length editors. The dialog framework calls UpdateDialogData in one
 * of two directions. With false it copies the properties into the editors, and with true it copies
 * the editors back into the properties. The object comes from the Data member, and the
 * updatingDialogData flag blocks nested calls while a copy runs. InitializeComponent builds the
 * editors, and Dispose frees the components container.
 */
using System;
using Brivelin.CyGUI.Controls;
namespace Brivelin.PlugIns.PsiTherm.Elements.BoundaryLegend
{
    public partial class BoundaryLegendPage : Brivelin.CyGUI.Base.CyUserDialogPage
    {
        /// <summary>
        /// Dispose releases this container when it is not null.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        public BoundaryLegendPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The result tells the caller which direction ran or why nothing ran: FAILURE for a nested
        /// call or an exception, and INVALID_DIALOG_DATA when Data is not a
        /// BoundaryLegendProperties.
        /// </summary>
        protected override Brivelin.CyGUI.Base.UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            try
            {
                // A call made while a copy is already in progress returns FAILURE here, so setting
                // editor values below cannot restart the copy partway through.
                if (this.updatingDialogData)
                {
                    return Brivelin.CyGUI.Base.UpdateDialogDataResult.FAILURE;
                }

                // The as cast yields null both for null Data and for any other type, and both
                // cases are reported as invalid data rather than thrown.
                BoundaryLegendProperties properties = this.Data as BoundaryLegendProperties;
                if (properties == null)
                {
                    return Brivelin.CyGUI.Base.UpdateDialogDataResult.INVALID_DIALOG_DATA;
                }

                CyGUI.Base.UpdateDialogDataResult result;

                // The flag is set before any editor or property is touched. It is cleared on both
                // exits, including the catch block, so a failed call does not leave the page
                // locked.
                this.updatingDialogData = true;
                if (updateDialogData == false)
                {
                    // These lines replace the editor default of 1 from InitializeComponent; for
                    // example, a TextSize of 0.05 shows as 0.050 because the editor has three
                    // decimal places.
                    m_colHeaderNumeric.Value = properties.ColumnHeaderSize;
                    m_textSizeNumeric.Value = properties.TextSize;
                    m_boundaryWidthNumeric.Value = properties.BoundaryColumnWidth;
                    m_heatResistanceWidthNumeric.Value = properties.HeatResistanceWidth;
                    m_numberWidthNumeric.Value = properties.NumberWidth;
                    m_heatFlowWidthNumeric.Value = properties.HeatFlowWidth;
                    m_temperatureWidthNumeric.Value = properties.TemperatureWidth;

                    result = CyGUI.Base.UpdateDialogDataResult.UPDATED_FROM_DATA;
                }
                else
                {
                    // Editor values go straight into the properties with no check in this method;
                    // the editors' MaxValue of 500 is the only limit set in this file. Height has
                    // no editor and keeps its value.
                    properties.ColumnHeaderSize = m_colHeaderNumeric.Value;
                    properties.TextSize = m_textSizeNumeric.Value;
                    properties.BoundaryColumnWidth = m_boundaryWidthNumeric.Value;
                    properties.HeatResistanceWidth = m_heatResistanceWidthNumeric.Value;
                    properties.NumberWidth = m_numberWidthNumeric.Value;
                    properties.HeatFlowWidth = m_heatFlowWidthNumeric.Value;
                    properties.TemperatureWidth = m_temperatureWidthNumeric.Value;

                    result = CyGUI.Base.UpdateDialogDataResult.UPDATED_DIALOG_DATA;
                }
                this.updatingDialogData = false;
                return result;
            }
            catch (Exception eX)
            {
                this.updatingDialogData = false;
                // Only the stack trace is logged, not the exception message.
                Brivelin.PrilaZo.Logging.Log(this, eX.StackTrace, Brivelin.PrilaZo.LoggingType.Error);
                return CyGUI.Base.UpdateDialogDataResult.FAILURE;
            }
        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Managed components are released only on an explicit Dispose call, not from a
            // finalizer.
            if (disposing)
            {
                if (this.components != null)
                    this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            this.ultraLabel7 = new Infragistics.Win.Misc.UltraLabel();
            this.m_boundaryWidthNumeric = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraLabel6 = new Infragistics.Win.Misc.UltraLabel();
            this.m_textSizeNumeric = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ultraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.m_colHeaderNumeric = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ultraGroupBox2 = new Infragistics.Win.Misc.UltraGroupBox();
            this.m_heatResistanceWidthNumeric = new Brivelin.CyGUI.Controls.NumericEditor();
            this.m_temperatureWidthNumeric = new Brivelin.CyGUI.Controls.NumericEditor();
            this.m_heatFlowWidthNumeric = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.m_numberWidthNumeric = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ultraLabel5 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.ultraLabel3 = new Infragistics.Win.Misc.UltraLabel();
            ((System.ComponentModel.ISupportInitialize)(this.m_boundaryWidthNumeric)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.ultraGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_textSizeNumeric)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_colHeaderNumeric)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).BeginInit();
            this.ultraGroupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_heatResistanceWidthNumeric)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_temperatureWidthNumeric)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_heatFlowWidthNumeric)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_numberWidthNumeric)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // ultraLabel7
            // 
            appearance1.BackColor = System.Drawing.Color.Transparent;
            appearance1.TextVAlignAsString = "Middle";
            this.ultraLabel7.Appearance = appearance1;
            this.ultraLabel7.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.ultraLabel7.Location = new System.Drawing.Point(78, 19);
            this.ultraLabel7.Name = "ultraLabel7";
            this.ultraLabel7.Size = new System.Drawing.Size(92, 20);
            this.ultraLabel7.TabIndex = 32;
            this.ultraLabel7.Text = "Randspalte [m]:";
            // 
            // m_boundaryWidthNumeric
            // 
            this.m_boundaryWidthNumeric.BackColor = System.Drawing.Color.Transparent;
            this.m_boundaryWidthNumeric.DecimalPlaces = 3;
            this.m_boundaryWidthNumeric.LabelWidth = 50;
            this.m_boundaryWidthNumeric.Location = new System.Drawing.Point(78, 45);
            this.m_boundaryWidthNumeric.MaxValue = 500D;
            this.m_boundaryWidthNumeric.Name = "m_boundaryWidthNumeric";
            this.m_boundaryWidthNumeric.Size = new System.Drawing.Size(107, 21);
            this.m_boundaryWidthNumeric.TabIndex = 33;
            this.m_boundaryWidthNumeric.Value = 1D;
            this.m_boundaryWidthNumeric.ValueType = Brivelin.CyGUI.Controls.NumericValueType.LENGTH;
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.Controls.Add(this.ultraLabel6);
            this.ultraGroupBox1.Controls.Add(this.m_textSizeNumeric);
            this.ultraGroupBox1.Controls.Add(this.ultraLabel2);
            this.ultraGroupBox1.Controls.Add(this.m_colHeaderNumeric);
            this.ultraGroupBox1.Location = new System.Drawing.Point(7, 9);
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            this.ultraGroupBox1.Size = new System.Drawing.Size(375, 82);
            this.ultraGroupBox1.TabIndex = 31;
            this.ultraGroupBox1.Text = "Tabellen";
            // 
            // ultraLabel6
            // 
            appearance2.TextVAlignAsString = "Middle";
            this.ultraLabel6.Appearance = appearance2;
            this.ultraLabel6.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.ultraLabel6.Location = new System.Drawing.Point(11, 48);
            this.ultraLabel6.Name = "ultraLabel6";
            this.ultraLabel6.Size = new System.Drawing.Size(112, 23);
            this.ultraLabel6.TabIndex = 21;
            this.ultraLabel6.Text = "Schriftgröße [m]:";
            // 
            // m_textSizeNumeric
            // 
            this.m_textSizeNumeric.BackColor = System.Drawing.Color.Transparent;
            this.m_textSizeNumeric.DecimalPlaces = 3;
            this.m_textSizeNumeric.LabelWidth = 50;
            this.m_textSizeNumeric.Location = new System.Drawing.Point(135, 48);
            this.m_textSizeNumeric.MaxValue = 500D;
            this.m_textSizeNumeric.Name = "m_textSizeNumeric";
            this.m_textSizeNumeric.Size = new System.Drawing.Size(118, 21);
            this.m_textSizeNumeric.TabIndex = 22;
            this.m_textSizeNumeric.Value = 1D;
            this.m_textSizeNumeric.ValueType = Brivelin.CyGUI.Controls.NumericValueType.LENGTH;
            // 
            // ultraLabel2
            // 
            appearance3.TextVAlignAsString = "Middle";
            this.ultraLabel2.Appearance = appearance3;
            this.ultraLabel2.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.ultraLabel2.Location = new System.Drawing.Point(11, 19);
            this.ultraLabel2.Name = "ultraLabel2";
            this.ultraLabel2.Size = new System.Drawing.Size(112, 23);
            this.ultraLabel2.TabIndex = 19;
            this.ultraLabel2.Text = "Spaltenkopf [m]:";
            // 
            // m_colHeaderNumeric
            // 
            this.m_colHeaderNumeric.BackColor = System.Drawing.Color.Transparent;
            this.m_colHeaderNumeric.DecimalPlaces = 3;
            this.m_colHeaderNumeric.LabelWidth = 50;
            this.m_colHeaderNumeric.Location = new System.Drawing.Point(135, 19);
            this.m_colHeaderNumeric.MaxValue = 500D;
            this.m_colHeaderNumeric.Name = "m_colHeaderNumeric";
            this.m_colHeaderNumeric.Size = new System.Drawing.Size(118, 21);
            this.m_colHeaderNumeric.TabIndex = 20;
            this.m_colHeaderNumeric.Value = 1D;
            this.m_colHeaderNumeric.ValueType = Brivelin.CyGUI.Controls.NumericValueType.LENGTH;
            // 
            // ultraGroupBox2
            // 
            this.ultraGroupBox2.Controls.Add(this.m_heatResistanceWidthNumeric);
            this.ultraGroupBox2.Controls.Add(this.m_temperatureWidthNumeric);
            this.ultraGroupBox2.Controls.Add(this.m_heatFlowWidthNumeric);
            this.ultraGroupBox2.Controls.Add(this.m_boundaryWidthNumeric);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel1);
            this.ultraGroupBox2.Controls.Add(this.m_numberWidthNumeric);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel5);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel4);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel3);
            this.ultraGroupBox2.Controls.Add(this.ultraLabel7);
            this.ultraGroupBox2.Location = new System.Drawing.Point(7, 98);
            this.ultraGroupBox2.Name = "ultraGroupBox2";
            this.ultraGroupBox2.Size = new System.Drawing.Size(375, 78);
            this.ultraGroupBox2.TabIndex = 34;
            this.ultraGroupBox2.Text = "Breiten der Spalten";
            // 
            // m_heatResistanceWidthNumeric
            // 
            this.m_heatResistanceWidthNumeric.BackColor = System.Drawing.Color.Transparent;
            this.m_heatResistanceWidthNumeric.DecimalPlaces = 3;
            this.m_heatResistanceWidthNumeric.LabelWidth = 50;
            this.m_heatResistanceWidthNumeric.Location = new System.Drawing.Point(293, 45);
            this.m_heatResistanceWidthNumeric.MaxValue = 500D;
            this.m_heatResistanceWidthNumeric.Name = "m_heatResistanceWidthNumeric";
            this.m_heatResistanceWidthNumeric.Size = new System.Drawing.Size(92, 21);
            this.m_heatResistanceWidthNumeric.TabIndex = 32;
            this.m_heatResistanceWidthNumeric.Value = 1D;
            this.m_heatResistanceWidthNumeric.ValueType = Brivelin.CyGUI.Controls.NumericValueType.LENGTH;
            // 
            // m_temperatureWidthNumeric
            // 
            this.m_temperatureWidthNumeric.BackColor = System.Drawing.Color.Transparent;
            this.m_temperatureWidthNumeric.DecimalPlaces = 3;
            this.m_temperatureWidthNumeric.LabelWidth = 50;
            this.m_temperatureWidthNumeric.Location = new System.Drawing.Point(233, 45);
            this.m_temperatureWidthNumeric.MaxValue = 500D;
            this.m_temperatureWidthNumeric.Name = "m_temperatureWidthNumeric";
            this.m_temperatureWidthNumeric.Size = new System.Drawing.Size(92, 21);
            this.m_temperatureWidthNumeric.TabIndex = 35;
            this.m_temperatureWidthNumeric.Value = 1D;
            this.m_temperatureWidthNumeric.ValueType = Brivelin.CyGUI.Controls.NumericValueType.LENGTH;
            // 
            // m_heatFlowWidthNumeric
            // 
            this.m_heatFlowWidthNumeric.BackColor = System.Drawing.Color.Transparent;
            this.m_heatFlowWidthNumeric.DecimalPlaces = 3;
            this.m_heatFlowWidthNumeric.LabelWidth = 50;
            this.m_heatFlowWidthNumeric.Location = new System.Drawing.Point(172, 45);
            this.m_heatFlowWidthNumeric.MaxValue = 500D;
            this.m_heatFlowWidthNumeric.Name = "m_heatFlowWidthNumeric";
            this.m_heatFlowWidthNumeric.Size = new System.Drawing.Size(92, 21);
            this.m_heatFlowWidthNumeric.TabIndex = 37;
            this.m_heatFlowWidthNumeric.Value = 1D;
            this.m_heatFlowWidthNumeric.ValueType = Brivelin.CyGUI.Controls.NumericValueType.LENGTH;
            // 
            // ultraLabel1
            // 
            appearance4.BackColor = System.Drawing.Color.Transparent;
            appearance4.TextVAlignAsString = "Middle";
            this.ultraLabel1.Appearance = appearance4;
            this.ultraLabel1.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.ultraLabel1.Location = new System.Drawing.Point(11, 19);
            this.ultraLabel1.Name = "ultraLabel1";
            this.ultraLabel1.Size = new System.Drawing.Size(30, 20);
            this.ultraLabel1.TabIndex = 38;
            this.ultraLabel1.Text = "Nr.:";
            // 
            // m_numberWidthNumeric
            // 
            this.m_numberWidthNumeric.BackColor = System.Drawing.Color.Transparent;
            this.m_numberWidthNumeric.DecimalPlaces = 3;
            this.m_numberWidthNumeric.LabelWidth = 50;
            this.m_numberWidthNumeric.Location = new System.Drawing.Point(11, 45);
            this.m_numberWidthNumeric.MaxValue = 500D;
            this.m_numberWidthNumeric.Name = "m_numberWidthNumeric";
            this.m_numberWidthNumeric.Size = new System.Drawing.Size(92, 21);
            this.m_numberWidthNumeric.TabIndex = 39;
            this.m_numberWidthNumeric.Value = 1D;
            this.m_numberWidthNumeric.ValueType = Brivelin.CyGUI.Controls.NumericValueType.LENGTH;
            // 
            // ultraLabel5
            // 
            appearance5.BackColor = System.Drawing.Color.Transparent;
            appearance5.TextVAlignAsString = "Middle";
            this.ultraLabel5.Appearance = appearance5;
            this.ultraLabel5.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.ultraLabel5.Location = new System.Drawing.Point(172, 19);
            this.ultraLabel5.Name = "ultraLabel5";
            this.ultraLabel5.Size = new System.Drawing.Size(55, 20);
            this.ultraLabel5.TabIndex = 36;
            this.ultraLabel5.Text = "WL [W]:";
            // 
            // ultraLabel4
            // 
            appearance6.BackColor = System.Drawing.Color.Transparent;
            appearance6.TextVAlignAsString = "Middle";
            this.ultraLabel4.Appearance = appearance6;
            this.ultraLabel4.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.ultraLabel4.Location = new System.Drawing.Point(233, 19);
            this.ultraLabel4.Name = "ultraLabel4";
            this.ultraLabel4.Size = new System.Drawing.Size(43, 20);
            this.ultraLabel4.TabIndex = 34;
            this.ultraLabel4.Text = "t [°C]:";
            // 
            // ultraLabel3
            // 
            appearance7.BackColor = System.Drawing.Color.Transparent;
            appearance7.TextVAlignAsString = "Middle";
            this.ultraLabel3.Appearance = appearance7;
            this.ultraLabel3.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.ultraLabel3.Location = new System.Drawing.Point(293, 19);
            this.ultraLabel3.Name = "ultraLabel3";
            this.ultraLabel3.Size = new System.Drawing.Size(72, 20);
            this.ultraLabel3.TabIndex = 31;
            this.ultraLabel3.Text = "R [m²K/W]:";
            // 
            // BoundaryLegendPage
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ultraGroupBox2);
            this.Controls.Add(this.ultraGroupBox1);
            this.Name = "BoundaryLegendPage";
            this.Size = new System.Drawing.Size(393, 189);
            ((System.ComponentModel.ISupportInitialize)(this.m_boundaryWidthNumeric)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ultraGroupBox1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_textSizeNumeric)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_colHeaderNumeric)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox2)).EndInit();
            this.ultraGroupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_heatResistanceWidthNumeric)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_temperatureWidthNumeric)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_heatFlowWidthNumeric)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_numberWidthNumeric)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        /// <summary>
        /// The labels and group boxes only lay out the page; UpdateDialogData reads and writes only
        /// the seven NumericEditor fields.
        /// </summary>
        private Infragistics.Win.Misc.UltraLabel ultraLabel7;
        private NumericEditor m_boundaryWidthNumeric;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox1;
        private Infragistics.Win.Misc.UltraLabel ultraLabel6;
        private NumericEditor m_textSizeNumeric;
        private Infragistics.Win.Misc.UltraLabel ultraLabel2;
        private NumericEditor m_colHeaderNumeric;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBox2;
        private NumericEditor m_heatResistanceWidthNumeric;
        private NumericEditor m_temperatureWidthNumeric;
        private NumericEditor m_heatFlowWidthNumeric;
        private Infragistics.Win.Misc.UltraLabel ultraLabel1;
        private NumericEditor m_numberWidthNumeric;
        private Infragistics.Win.Misc.UltraLabel ultraLabel5;
        private Infragistics.Win.Misc.UltraLabel ultraLabel4;
        private Infragistics.Win.Misc.UltraLabel ultraLabel3;
    }
}
