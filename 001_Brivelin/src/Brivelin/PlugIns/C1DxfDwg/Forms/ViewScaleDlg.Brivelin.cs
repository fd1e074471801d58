namespace Brivelin.Plugins.C1DxfDwg.Forms
{
    partial class ViewScaleDlg
    {
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ViewScaleDlg));
            this.groupBoxViewDim = new System.Windows.Forms.GroupBox();
            this.numericBoxViewDimY = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.label5 = new Infragistics.Win.Misc.UltraLabel();
            this.numericBoxViewDimX = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.label4 = new Infragistics.Win.Misc.UltraLabel();
            this.groupBoxScale = new System.Windows.Forms.GroupBox();
            this.m_numericEditorScaleData = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.label3 = new Infragistics.Win.Misc.UltraLabel();
            this.numericBoxViewScale = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.label2 = new Infragistics.Win.Misc.UltraLabel();
            this.numericBoxViewDimScale = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.label1 = new Infragistics.Win.Misc.UltraLabel();
            this.groupBoxDwgDim = new System.Windows.Forms.GroupBox();
            this.numericBoxDwgHeight = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.label6 = new Infragistics.Win.Misc.UltraLabel();
            this.numericBoxDwgWidth = new Brivelin.AECPlus.Tools.BatiNumericBox();
            this.label7 = new Infragistics.Win.Misc.UltraLabel();
            this.m_sketch = new Brivelin.CyGUI.Sketches.SketchDynamic();
            this.ultraGroupBox1 = new Infragistics.Win.Misc.UltraGroupBox();
            this.labelExampleData = new System.Windows.Forms.Label();
            this.numericEditor1 = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ultraLabel1 = new Infragistics.Win.Misc.UltraLabel();
            this.groupBoxViewDim.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericBoxViewDimY)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericBoxViewDimX)).BeginInit();
            this.groupBoxScale.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_numericEditorScaleData)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericBoxViewScale)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericBoxViewDimScale)).BeginInit();
            this.groupBoxDwgDim.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericBoxDwgHeight)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericBoxDwgWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.ultraGroupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor1)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBoxViewDim
            // 
            this.groupBoxViewDim.Controls.Add(this.numericBoxViewDimY);
            this.groupBoxViewDim.Controls.Add(this.label5);
            this.groupBoxViewDim.Controls.Add(this.numericBoxViewDimX);
            this.groupBoxViewDim.Controls.Add(this.label4);
            resources.ApplyResources(this.groupBoxViewDim, "groupBoxViewDim");
            this.groupBoxViewDim.Name = "groupBoxViewDim";
            this.groupBoxViewDim.TabStop = false;
            // 
            // numericBoxViewDimY
            // 
            this.numericBoxViewDimY.BackColor = System.Drawing.SystemColors.Control;
            this.numericBoxViewDimY.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.AbsoluteValue;
            resources.ApplyResources(this.numericBoxViewDimY, "numericBoxViewDimY");
            this.numericBoxViewDimY.MaxValue = 9999D;
            this.numericBoxViewDimY.MinValue = -9999D;
            this.numericBoxViewDimY.Name = "numericBoxViewDimY";
            this.numericBoxViewDimY.Value = 1D;
            this.numericBoxViewDimY.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // numericBoxViewDimX
            // 
            this.numericBoxViewDimX.BackColor = System.Drawing.SystemColors.Control;
            this.numericBoxViewDimX.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.AbsoluteValue;
            resources.ApplyResources(this.numericBoxViewDimX, "numericBoxViewDimX");
            this.numericBoxViewDimX.MaxValue = 9999D;
            this.numericBoxViewDimX.MinValue = -9999D;
            this.numericBoxViewDimX.Name = "numericBoxViewDimX";
            this.numericBoxViewDimX.Value = 1D;
            this.numericBoxViewDimX.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // groupBoxScale
            // 
            this.groupBoxScale.Controls.Add(this.m_numericEditorScaleData);
            this.groupBoxScale.Controls.Add(this.label3);
            this.groupBoxScale.Controls.Add(this.numericBoxViewScale);
            this.groupBoxScale.Controls.Add(this.label2);
            this.groupBoxScale.Controls.Add(this.numericBoxViewDimScale);
            this.groupBoxScale.Controls.Add(this.label1);
            resources.ApplyResources(this.groupBoxScale, "groupBoxScale");
            this.groupBoxScale.Name = "groupBoxScale";
            this.groupBoxScale.TabStop = false;
            // 
            // m_numericEditorScaleData
            // 
            this.m_numericEditorScaleData.BackColor = System.Drawing.SystemColors.Control;
            this.m_numericEditorScaleData.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.Common;
            this.m_numericEditorScaleData.DecimalPlaces = 6;
            resources.ApplyResources(this.m_numericEditorScaleData, "m_numericEditorScaleData");
            this.m_numericEditorScaleData.MaxValue = 9999D;
            this.m_numericEditorScaleData.MinValue = -9999D;
            this.m_numericEditorScaleData.Name = "m_numericEditorScaleData";
            this.m_numericEditorScaleData.Value = 1D;
            this.m_numericEditorScaleData.Leave += new System.EventHandler(this.OnScaleFactorValueChanged);
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // numericBoxViewScale
            // 
            this.numericBoxViewScale.BackColor = System.Drawing.SystemColors.Control;
            this.numericBoxViewScale.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.AbsoluteValue;
            resources.ApplyResources(this.numericBoxViewScale, "numericBoxViewScale");
            this.numericBoxViewScale.MaxValue = 9999D;
            this.numericBoxViewScale.MinValue = -9999D;
            this.numericBoxViewScale.Name = "numericBoxViewScale";
            this.numericBoxViewScale.Value = 1D;
            this.numericBoxViewScale.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // numericBoxViewDimScale
            // 
            this.numericBoxViewDimScale.BackColor = System.Drawing.SystemColors.Control;
            this.numericBoxViewDimScale.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.AbsoluteValue;
            resources.ApplyResources(this.numericBoxViewDimScale, "numericBoxViewDimScale");
            this.numericBoxViewDimScale.MaxValue = 9999D;
            this.numericBoxViewDimScale.MinValue = -9999D;
            this.numericBoxViewDimScale.Name = "numericBoxViewDimScale";
            this.numericBoxViewDimScale.Value = 1D;
            this.numericBoxViewDimScale.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // groupBoxDwgDim
            // 
            this.groupBoxDwgDim.Controls.Add(this.numericBoxDwgHeight);
            this.groupBoxDwgDim.Controls.Add(this.label6);
            this.groupBoxDwgDim.Controls.Add(this.numericBoxDwgWidth);
            this.groupBoxDwgDim.Controls.Add(this.label7);
            resources.ApplyResources(this.groupBoxDwgDim, "groupBoxDwgDim");
            this.groupBoxDwgDim.Name = "groupBoxDwgDim";
            this.groupBoxDwgDim.TabStop = false;
            // 
            // numericBoxDwgHeight
            // 
            this.numericBoxDwgHeight.BackColor = System.Drawing.SystemColors.Control;
            this.numericBoxDwgHeight.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.AbsoluteValue;
            resources.ApplyResources(this.numericBoxDwgHeight, "numericBoxDwgHeight");
            this.numericBoxDwgHeight.MaxValue = 9999D;
            this.numericBoxDwgHeight.MinValue = -9999D;
            this.numericBoxDwgHeight.Name = "numericBoxDwgHeight";
            this.numericBoxDwgHeight.Value = 1D;
            this.numericBoxDwgHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // numericBoxDwgWidth
            // 
            this.numericBoxDwgWidth.BackColor = System.Drawing.SystemColors.Control;
            this.numericBoxDwgWidth.BatiValueType = Brivelin.AECPlus.Tools.eBatiNumericValueType.AbsoluteValue;
            resources.ApplyResources(this.numericBoxDwgWidth, "numericBoxDwgWidth");
            this.numericBoxDwgWidth.MaxValue = 9999D;
            this.numericBoxDwgWidth.MinValue = -9999D;
            this.numericBoxDwgWidth.Name = "numericBoxDwgWidth";
            this.numericBoxDwgWidth.Value = 1D;
            this.numericBoxDwgWidth.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Common;
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // m_sketch
            // 
            resources.ApplyResources(this.m_sketch, "m_sketch");
            this.m_sketch.BackColor = System.Drawing.Color.White;
            this.m_sketch.DecimalPlaces = 0;
            this.m_sketch.Name = "m_sketch";
            this.m_sketch.VirtualSize = new System.Drawing.Size(280, 329);
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.Controls.Add(this.ultraLabel1);
            this.ultraGroupBox1.Controls.Add(this.labelExampleData);
            this.ultraGroupBox1.Controls.Add(this.numericEditor1);
            resources.ApplyResources(this.ultraGroupBox1, "ultraGroupBox1");
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            // 
            // labelExampleData
            // 
            resources.ApplyResources(this.labelExampleData, "labelExampleData");
            this.labelExampleData.Name = "labelExampleData";
            // 
            // numericEditor1
            // 
            this.numericEditor1.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.numericEditor1, "numericEditor1");
            this.numericEditor1.MaxValue = 10000D;
            this.numericEditor1.MinValue = 1D;
            this.numericEditor1.Name = "numericEditor1";
            this.numericEditor1.Value = 1D;
            // 
            // ultraLabel1
            // 
            resources.ApplyResources(this.ultraLabel1, "ultraLabel1");
            this.ultraLabel1.Name = "ultraLabel1";
            // 
            // ViewScaleDlg
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.ultraGroupBox1);
            this.Controls.Add(this.m_sketch);
            this.Controls.Add(this.groupBoxScale);
            this.Controls.Add(this.groupBoxDwgDim);
            this.Controls.Add(this.groupBoxViewDim);
            this.Name = "ViewScaleDlg";
            this.Controls.SetChildIndex(this.groupBoxViewDim, 0);
            this.Controls.SetChildIndex(this.groupBoxDwgDim, 0);
            this.Controls.SetChildIndex(this.groupBoxScale, 0);
            this.Controls.SetChildIndex(this.m_sketch, 0);
            this.Controls.SetChildIndex(this.ultraGroupBox1, 0);
            this.groupBoxViewDim.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numericBoxViewDimY)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericBoxViewDimX)).EndInit();
            this.groupBoxScale.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_numericEditorScaleData)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericBoxViewScale)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericBoxViewDimScale)).EndInit();
            this.groupBoxDwgDim.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numericBoxDwgHeight)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numericBoxDwgWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ultraGroupBox1.ResumeLayout(false);
            this.ultraGroupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericEditor1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

    }
}
