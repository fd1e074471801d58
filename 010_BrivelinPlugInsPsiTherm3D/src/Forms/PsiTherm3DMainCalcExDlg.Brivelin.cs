namespace Brivelin.PlugIns.PsiTherm3D.Forms
{
    using Infragistics.Win;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    
    
    
    public class PsiTherm3DMainCalcExDlg : CyGUI.Base.CyDialog
    {

        private System.ComponentModel.IContainer components;

        private UltraGroupBox groupBoxOptions;

        private UltraCheckEditor checkSewElements;

        private UltraLabel labelSewElements;

        private UltraCheckEditor checkVariableElementSize;

        private UltraLabel labelMaxElementSize;

        private CyGUI.Controls.NumericEditor numMaxElementSizeOnBorder;

        private UltraLabel labelIndicator;

        private CyGUI.Controls.NumericEditor numIndicatorVariableElementSize;

        private UltraLabel labelAdaptiveOptimization;

        private UltraCheckEditor checkAdaptiveTopologyOptimization;

        private System.Windows.Forms.CheckBox check8NodeElements;

        public PsiTherm3DMainCalcExDlg()
        {
            this.InitializeComponent();
            this.UpdateEnabledStates();
        }

        public bool CalcSewElements
        {
            get
            {
                return this.checkSewElements.Checked;
            }
            set
            {
                this.checkSewElements.Checked = value;
            }
        }

        public bool CalcWithVariableElementSize
        {
            get
            {
                return this.checkVariableElementSize.Checked;
            }
            set
            {
                this.checkVariableElementSize.Checked = value;
            }
        }

        public double CalcMaxiFiniteElementSizeOnBorder
        {
            get
            {
                return this.numMaxElementSizeOnBorder.Value;
            }
            set
            {
                this.numMaxElementSizeOnBorder.Value = value;
            }
        }

        public double CalcIndicatorVariableElementSize
        {
            get
            {
                return this.numIndicatorVariableElementSize.Value;
            }
            set
            {
                this.numIndicatorVariableElementSize.Value = value;
            }
        }

        public bool CalcAdaptiveTopologyOptimization
        {
            get
            {
                return this.checkAdaptiveTopologyOptimization.Checked;
            }
            set
            {
                this.checkAdaptiveTopologyOptimization.Checked = value;
            }
        }

        public bool CalcWith8NodeElements
        {
            get
            {
                return this.check8NodeElements.Checked;
            }
            set
            {
                this.check8NodeElements.Checked = value;
            }
        }

        private void UpdateEnabledStates()
        {
            this.labelSewElements.Enabled = this.checkSewElements.Checked;
            bool variableSize = this.checkVariableElementSize.Checked;
            this.numIndicatorVariableElementSize.Enabled = variableSize;
            this.numMaxElementSizeOnBorder.Enabled = variableSize;
            this.checkAdaptiveTopologyOptimization.Enabled = variableSize;
            this.labelAdaptiveOptimization.Enabled = variableSize;
            this.labelIndicator.Enabled = variableSize;
            this.labelMaxElementSize.Enabled = variableSize;
        }

        private void OnSewElementsCheckedChanged(object sender, System.EventArgs e)
        {
            this.UpdateEnabledStates();
        }

        private void OnVariableElementSizeCheckedChanged(object sender, System.EventArgs e)
        {
            this.UpdateEnabledStates();
        }

        protected override void Dispose(bool disposing)
        {
            if ((disposing && (this.components != null)))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PsiTherm3DMainCalcExDlg));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            this.groupBoxOptions = new Infragistics.Win.Misc.UltraGroupBox();
            this.check8NodeElements = new System.Windows.Forms.CheckBox();
            this.checkAdaptiveTopologyOptimization = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.labelAdaptiveOptimization = new Infragistics.Win.Misc.UltraLabel();
            this.labelIndicator = new Infragistics.Win.Misc.UltraLabel();
            this.numIndicatorVariableElementSize = new CyGUI.Controls.NumericEditor();
            this.labelMaxElementSize = new Infragistics.Win.Misc.UltraLabel();
            this.numMaxElementSizeOnBorder = new CyGUI.Controls.NumericEditor();
            this.checkVariableElementSize = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.labelSewElements = new Infragistics.Win.Misc.UltraLabel();
            this.checkSewElements = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxOptions)).BeginInit();
            this.groupBoxOptions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.checkAdaptiveTopologyOptimization)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numIndicatorVariableElementSize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numMaxElementSizeOnBorder)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.checkVariableElementSize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.checkSewElements)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBoxOptions
            // 
            this.groupBoxOptions.Controls.Add(this.check8NodeElements);
            this.groupBoxOptions.Controls.Add(this.checkAdaptiveTopologyOptimization);
            this.groupBoxOptions.Controls.Add(this.labelAdaptiveOptimization);
            this.groupBoxOptions.Controls.Add(this.labelIndicator);
            this.groupBoxOptions.Controls.Add(this.numIndicatorVariableElementSize);
            this.groupBoxOptions.Controls.Add(this.labelMaxElementSize);
            this.groupBoxOptions.Controls.Add(this.numMaxElementSizeOnBorder);
            this.groupBoxOptions.Controls.Add(this.checkVariableElementSize);
            this.groupBoxOptions.Controls.Add(this.labelSewElements);
            this.groupBoxOptions.Controls.Add(this.checkSewElements);
            resources.ApplyResources(this.groupBoxOptions, "kk");
            this.groupBoxOptions.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.groupBoxOptions.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOnBorder;
            this.groupBoxOptions.Name = "kk";
            this.groupBoxOptions.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2010;
            // 
            // check8NodeElements
            // 
            this.check8NodeElements.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.check8NodeElements, "kr");
            this.check8NodeElements.Name = "kr";
            this.check8NodeElements.UseVisualStyleBackColor = false;
            // 
            // checkAdaptiveTopologyOptimization
            // 
            this.checkAdaptiveTopologyOptimization.BackColor = System.Drawing.Color.Transparent;
            this.checkAdaptiveTopologyOptimization.BackColorInternal = System.Drawing.Color.Transparent;
            appearance1.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance1.FontData, "resource19");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "";
            this.checkAdaptiveTopologyOptimization.CheckedAppearance = appearance1;
            resources.ApplyResources(this.checkAdaptiveTopologyOptimization, "kq");
            this.checkAdaptiveTopologyOptimization.Name = "kq";
            // 
            // labelAdaptiveOptimization
            // 
            appearance2.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance2, "appearance2");
            resources.ApplyResources(appearance2.FontData, "resource24");
            appearance2.ForceApplyResources = "";
            this.labelAdaptiveOptimization.Appearance = appearance2;
            resources.ApplyResources(this.labelAdaptiveOptimization, "T");
            this.labelAdaptiveOptimization.Name = "T";
            // 
            // labelIndicator
            // 
            appearance3.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance3, "appearance3");
            resources.ApplyResources(appearance3.FontData, "resource25");
            appearance3.ForceApplyResources = "";
            this.labelIndicator.Appearance = appearance3;
            resources.ApplyResources(this.labelIndicator, "P");
            this.labelIndicator.Name = "P";
            // 
            // numIndicatorVariableElementSize
            // 
            this.numIndicatorVariableElementSize.BackColor = System.Drawing.Color.Transparent;
            this.numIndicatorVariableElementSize.DecimalPlaces = 0;
            this.numIndicatorVariableElementSize.LabelWidth = 30;
            resources.ApplyResources(this.numIndicatorVariableElementSize, "kp");
            this.numIndicatorVariableElementSize.MaxValue = 100000D;
            this.numIndicatorVariableElementSize.MinValue = 9D;
            this.numIndicatorVariableElementSize.Name = "kp";
            this.numIndicatorVariableElementSize.Value = 25D;
            this.numIndicatorVariableElementSize.ValueType = CyGUI.Controls.NumericValueType.IndicatorMax;
            // 
            // labelMaxElementSize
            // 
            appearance4.BackColor = System.Drawing.Color.Transparent;
            appearance4.BorderColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance4, "appearance4");
            resources.ApplyResources(appearance4.FontData, "resource26");
            appearance4.ForceApplyResources = "";
            this.labelMaxElementSize.Appearance = appearance4;
            resources.ApplyResources(this.labelMaxElementSize, "kn");
            this.labelMaxElementSize.Name = "kn";
            // 
            // numMaxElementSizeOnBorder
            // 
            this.numMaxElementSizeOnBorder.BackColor = System.Drawing.Color.Transparent;
            this.numMaxElementSizeOnBorder.DecimalPlaces = 3;
            this.numMaxElementSizeOnBorder.LabelWidth = 30;
            resources.ApplyResources(this.numMaxElementSizeOnBorder, "ko");
            this.numMaxElementSizeOnBorder.MaxValue = 10D;
            this.numMaxElementSizeOnBorder.Name = "ko";
            this.numMaxElementSizeOnBorder.Value = 1D;
            this.numMaxElementSizeOnBorder.ValueType = CyGUI.Controls.NumericValueType.Meter;
            // 
            // checkVariableElementSize
            // 
            this.checkVariableElementSize.BackColor = System.Drawing.Color.Transparent;
            this.checkVariableElementSize.BackColorInternal = System.Drawing.Color.Transparent;
            appearance5.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance5.FontData, "resource27");
            resources.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "";
            this.checkVariableElementSize.CheckedAppearance = appearance5;
            resources.ApplyResources(this.checkVariableElementSize, "M");
            this.checkVariableElementSize.Name = "M";
            this.checkVariableElementSize.CheckedChanged += new System.EventHandler(this.OnVariableElementSizeCheckedChanged);
            // 
            // labelSewElements
            // 
            appearance6.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance6.FontData, "resource28");
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "";
            this.labelSewElements.Appearance = appearance6;
            resources.ApplyResources(this.labelSewElements, "km");
            this.labelSewElements.Name = "km";
            // 
            // checkSewElements
            // 
            this.checkSewElements.BackColor = System.Drawing.Color.Transparent;
            this.checkSewElements.BackColorInternal = System.Drawing.Color.Transparent;
            appearance7.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance7.FontData, "resource29");
            resources.ApplyResources(appearance7, "appearance7");
            appearance7.ForceApplyResources = "";
            this.checkSewElements.CheckedAppearance = appearance7;
            resources.ApplyResources(this.checkSewElements, "kl");
            this.checkSewElements.Name = "kl";
            this.checkSewElements.CheckedChanged += new System.EventHandler(this.OnSewElementsCheckedChanged);
            // 
            // PsiTherm3DMainCalcExDlg
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBoxOptions);
            this.Name = "PsiTherm3DMainCalcExDlg";
            this.ShowIcon = false;
            this.Controls.SetChildIndex(this.groupBoxOptions, 0);
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxOptions)).EndInit();
            this.groupBoxOptions.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.checkAdaptiveTopologyOptimization)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numIndicatorVariableElementSize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numMaxElementSizeOnBorder)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.checkVariableElementSize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.checkSewElements)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
