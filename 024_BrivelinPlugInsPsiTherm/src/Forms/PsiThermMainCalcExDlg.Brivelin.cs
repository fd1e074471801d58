/*
 * Builds the dialog's control tree: one panel holds two group boxes, the first with the solver
 * options and the second with one check box, and the texts and positions come from the form's
 * resources. The defaults button's Click and the dialog's Layout event are wired to handlers in
 * the other part of the class. The auto-refine check box's CheckedChanged switches the refine
 * controls on and off.
 */
namespace Brivelin.PlugIns.PsiTherm.Forms {
    
    
    /// <summary>
    /// Description of PsiThermMainCalcExDlg.
    /// </summary>
    public partial class PsiThermMainCalcExDlg : Brivelin.CyGUI.Base.CyDialog {
        
        /// <summary>
        /// Designer variable used to keep track of non-visual components.
        /// </summary>
        private System.ComponentModel.IContainer components;
        
        private Infragistics.Win.Misc.UltraPanel UltraPanel2;
        
        private Infragistics.Win.Misc.UltraGroupBox grpSolverGeneralSettings;
        
        private Infragistics.Win.Misc.UltraLabel UltraLabel4;
        
        /// <summary>
        /// Holds two options; the other part of the class maps the checked index to the convergence
        /// limit 1.0 or 2.0.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraOptionSet cboBreakingBoundary;
        
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkAutoMeshRefine;
        
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkCheckConvergenz;
        
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkAdaptiveTopOpt;
        
        private Infragistics.Win.Misc.UltraGroupBox grpAdvancedSolverSettings;
        
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkTurboSolver;
        
        private Infragistics.Win.Misc.UltraLabel UltraLabel2;
        
        /// <summary>
        /// Takes whole numbers only, up to 16, and starts at 4.
        /// </summary>
        private Brivelin.CyGUI.Controls.NumericEditor numMaxRefinesPerElement;
        
        /// <summary>
        /// Its Click runs the handler that puts the refine count back to 4.
        /// </summary>
        private Infragistics.Win.Misc.UltraButton cmdDefaults;
        
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            // The designer components are released only on an explicit dispose, but the base call
            // always runs.
            if (disposing) {
                if ((components != null)) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        
        #region Windows Forms Designer generated code
        
        /// <summary>
        /// This method is required for Windows Forms designer support.
        /// Do not change the method contents inside the source code editor. The Forms designer might
        /// not be able to load this method if it was changed manually.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PsiThermMainCalcExDlg));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.ValueListItem valueListItem1 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.ValueListItem valueListItem2 = new Infragistics.Win.ValueListItem();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            this.UltraPanel2 = new Infragistics.Win.Misc.UltraPanel();
            this.grpSolverGeneralSettings = new Infragistics.Win.Misc.UltraGroupBox();
            this.chkTurboSolver = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.cmdDefaults = new Infragistics.Win.Misc.UltraButton();
            this.UltraLabel2 = new Infragistics.Win.Misc.UltraLabel();
            this.numMaxRefinesPerElement = new Brivelin.CyGUI.Controls.NumericEditor();
            this.UltraLabel4 = new Infragistics.Win.Misc.UltraLabel();
            this.cboBreakingBoundary = new Infragistics.Win.UltraWinEditors.UltraOptionSet();
            this.chkAutoMeshRefine = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.chkCheckConvergenz = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.grpAdvancedSolverSettings = new Infragistics.Win.Misc.UltraGroupBox();
            this.chkAdaptiveTopOpt = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.UltraPanel2.ClientArea.SuspendLayout();
            this.UltraPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grpSolverGeneralSettings)).BeginInit();
            this.grpSolverGeneralSettings.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.chkTurboSolver)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numMaxRefinesPerElement)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboBreakingBoundary)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkAutoMeshRefine)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkCheckConvergenz)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.grpAdvancedSolverSettings)).BeginInit();
            this.grpAdvancedSolverSettings.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.chkAdaptiveTopOpt)).BeginInit();
            this.SuspendLayout();
            // 
            // UltraPanel2
            // 
            // 
            // UltraPanel2.ClientArea
            // 
            this.UltraPanel2.ClientArea.Controls.Add(this.grpSolverGeneralSettings);
            this.UltraPanel2.ClientArea.Controls.Add(this.grpAdvancedSolverSettings);
            resources.ApplyResources(this.UltraPanel2, "UltraPanel2");
            this.UltraPanel2.Name = "UltraPanel2";
            // 
            // grpSolverGeneralSettings
            // 
            resources.ApplyResources(this.grpSolverGeneralSettings, "grpSolverGeneralSettings");
            this.grpSolverGeneralSettings.Controls.Add(this.chkTurboSolver);
            this.grpSolverGeneralSettings.Controls.Add(this.cmdDefaults);
            this.grpSolverGeneralSettings.Controls.Add(this.UltraLabel2);
            this.grpSolverGeneralSettings.Controls.Add(this.numMaxRefinesPerElement);
            this.grpSolverGeneralSettings.Controls.Add(this.UltraLabel4);
            this.grpSolverGeneralSettings.Controls.Add(this.cboBreakingBoundary);
            this.grpSolverGeneralSettings.Controls.Add(this.chkAutoMeshRefine);
            this.grpSolverGeneralSettings.Controls.Add(this.chkCheckConvergenz);
            this.grpSolverGeneralSettings.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.grpSolverGeneralSettings.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOnBorder;
            this.grpSolverGeneralSettings.Name = "grpSolverGeneralSettings";
            this.grpSolverGeneralSettings.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
            // 
            // chkTurboSolver
            // 
            this.chkTurboSolver.BackColor = System.Drawing.Color.Transparent;
            this.chkTurboSolver.BackColorInternal = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.chkTurboSolver, "chkTurboSolver");
            this.chkTurboSolver.Name = "chkTurboSolver";
            // 
            // cmdDefaults
            // 
            resources.ApplyResources(this.cmdDefaults, "cmdDefaults");
            this.cmdDefaults.Name = "cmdDefaults";
            this.cmdDefaults.Click += new System.EventHandler(this.MeshRefineExDlg_Load);
            // 
            // UltraLabel2
            // 
            appearance1.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "";
            this.UltraLabel2.Appearance = appearance1;
            resources.ApplyResources(this.UltraLabel2, "UltraLabel2");
            this.UltraLabel2.Name = "UltraLabel2";
            // 
            // numMaxRefinesPerElement
            // 
            this.numMaxRefinesPerElement.BackColor = System.Drawing.Color.Transparent;
            this.numMaxRefinesPerElement.DecimalPlaces = 0;
            this.numMaxRefinesPerElement.LabelWidth = 40;
            resources.ApplyResources(this.numMaxRefinesPerElement, "numMaxRefinesPerElement");
            this.numMaxRefinesPerElement.MaxValue = 16;
            this.numMaxRefinesPerElement.Name = "numMaxRefinesPerElement";
            this.numMaxRefinesPerElement.Value = 4;
            // 
            // UltraLabel4
            // 
            appearance2.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "";
            this.UltraLabel4.Appearance = appearance2;
            resources.ApplyResources(this.UltraLabel4, "UltraLabel4");
            this.UltraLabel4.Name = "UltraLabel4";
            // 
            // cboBreakingBoundary
            // 
            this.cboBreakingBoundary.BackColor = System.Drawing.Color.Transparent;
            this.cboBreakingBoundary.BackColorInternal = System.Drawing.Color.Transparent;
            this.cboBreakingBoundary.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;
            valueListItem1.DataValue = resources.GetString("valueListItem1.DataValue");
            resources.ApplyResources(valueListItem1, "valueListItem1");
            valueListItem1.ForceApplyResources = "";
            valueListItem2.DataValue = resources.GetString("valueListItem2.DataValue");
            resources.ApplyResources(valueListItem2, "valueListItem2");
            valueListItem2.ForceApplyResources = "";
            this.cboBreakingBoundary.Items.AddRange(new Infragistics.Win.ValueListItem[] {
            valueListItem1,
            valueListItem2});
            resources.ApplyResources(this.cboBreakingBoundary, "cboBreakingBoundary");
            this.cboBreakingBoundary.Name = "cboBreakingBoundary";
            this.cboBreakingBoundary.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // chkAutoMeshRefine
            // 
            this.chkAutoMeshRefine.BackColor = System.Drawing.Color.Transparent;
            this.chkAutoMeshRefine.BackColorInternal = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.chkAutoMeshRefine, "chkAutoMeshRefine");
            this.chkAutoMeshRefine.Name = "chkAutoMeshRefine";
            this.chkAutoMeshRefine.CheckedChanged += new System.EventHandler(this.chkAutoMeshRefine_CheckedChanged);
            // 
            // chkCheckConvergenz
            // 
            this.chkCheckConvergenz.BackColor = System.Drawing.Color.Transparent;
            this.chkCheckConvergenz.BackColorInternal = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.chkCheckConvergenz, "chkCheckConvergenz");
            this.chkCheckConvergenz.Name = "chkCheckConvergenz";
            // 
            // grpAdvancedSolverSettings
            // 
            resources.ApplyResources(this.grpAdvancedSolverSettings, "grpAdvancedSolverSettings");
            this.grpAdvancedSolverSettings.Controls.Add(this.chkAdaptiveTopOpt);
            this.grpAdvancedSolverSettings.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.grpAdvancedSolverSettings.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOnBorder;
            this.grpAdvancedSolverSettings.Name = "grpAdvancedSolverSettings";
            this.grpAdvancedSolverSettings.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
            // 
            // chkAdaptiveTopOpt
            // 
            this.chkAdaptiveTopOpt.BackColor = System.Drawing.Color.Transparent;
            this.chkAdaptiveTopOpt.BackColorInternal = System.Drawing.Color.Transparent;
            appearance3.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "";
            this.chkAdaptiveTopOpt.CheckedAppearance = appearance3;
            resources.ApplyResources(this.chkAdaptiveTopOpt, "chkAdaptiveTopOpt");
            this.chkAdaptiveTopOpt.Name = "chkAdaptiveTopOpt";
            // 
            // PsiThermMainCalcExDlg
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.UltraPanel2);
            this.Name = "PsiThermMainCalcExDlg";
            this.ShowIcon = false;
            this.Layout += new System.Windows.Forms.LayoutEventHandler(this.MeshRefineExDlg_Layout);
            this.Controls.SetChildIndex(this.UltraPanel2, 0);
            this.UltraPanel2.ClientArea.ResumeLayout(false);
            this.UltraPanel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grpSolverGeneralSettings)).EndInit();
            this.grpSolverGeneralSettings.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.chkTurboSolver)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numMaxRefinesPerElement)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cboBreakingBoundary)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkAutoMeshRefine)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkCheckConvergenz)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.grpAdvancedSolverSettings)).EndInit();
            this.grpAdvancedSolverSettings.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.chkAdaptiveTopOpt)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
