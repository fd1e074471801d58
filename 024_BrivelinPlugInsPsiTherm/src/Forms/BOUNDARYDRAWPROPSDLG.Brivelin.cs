/*
 * Builds the boundary drawing-options dialog: one group box holds four check editors and a nested
 * box with the preview label, another holds length editors for text and symbol height (four
 * decimals, -10000 to 10000, starting at 1). Each check editor's CheckedChanged runs
 * DocumentChanged to refresh the preview; the height editors get no handler.
 */
namespace Brivelin.PlugIns.PsiTherm.Forms
{
    partial class BoundaryDrawPropsDlg
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose( bool disposing )
        {
            if ( disposing && components != null )
                components.Dispose();

            base.Dispose( disposing );
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( BoundaryDrawPropsDlg ) );
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            this.ugInsulationFlag = new Infragistics.Win.Misc.UltraGroupBox();
            this.frDrawProps = new Infragistics.Win.Misc.UltraGroupBox();
            this.lblSymbol = new Infragistics.Win.Misc.UltraLabel();
            this.ckHeatflow = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ckTemperature = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ckTurbulator = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.ckNumber = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.grpReportedBoundary = new Infragistics.Win.Misc.UltraGroupBox();
            this.neSymbolHeight = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ulblSymbolHeight = new Infragistics.Win.Misc.UltraLabel();
            this.neTextHeight = new Brivelin.CyGUI.Controls.NumericEditor();
            this.ulblTextHeight = new Infragistics.Win.Misc.UltraLabel();
            this.ugInsulationFlag.BeginInit();
            this.ugInsulationFlag.SuspendLayout();
            this.frDrawProps.BeginInit();
            this.frDrawProps.SuspendLayout();
            this.ckHeatflow.BeginInit();
            this.ckTemperature.BeginInit();
            this.ckTurbulator.BeginInit();
            this.ckNumber.BeginInit();
            this.grpReportedBoundary.BeginInit();
            this.grpReportedBoundary.SuspendLayout();
            this.neSymbolHeight.BeginInit();
            this.neTextHeight.BeginInit();
            this.SuspendLayout();
            // 
            // ugInsulationFlag
            // 
            this.ugInsulationFlag.Controls.Add( this.frDrawProps );
            this.ugInsulationFlag.Controls.Add( this.ckHeatflow );
            this.ugInsulationFlag.Controls.Add( this.ckTemperature );
            this.ugInsulationFlag.Controls.Add( this.ckTurbulator );
            this.ugInsulationFlag.Controls.Add( this.ckNumber );
            resources.ApplyResources( this.ugInsulationFlag, "ugInsulationFlag" );
            this.ugInsulationFlag.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ugInsulationFlag.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOnBorder;
            this.ugInsulationFlag.Name = "ugInsulationFlag";
            this.ugInsulationFlag.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
            // 
            // frDrawProps
            // 
            this.frDrawProps.Controls.Add( this.lblSymbol );
            resources.ApplyResources( this.frDrawProps, "frDrawProps" );
            this.frDrawProps.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.frDrawProps.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOnBorder;
            this.frDrawProps.Name = "frDrawProps";
            this.frDrawProps.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
            // 
            // lblSymbol
            // 
            appearance1.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources( appearance1, "appearance1" );
            resources.ApplyResources( appearance1.FontData, "appearance1.FontData" );
            appearance1.ForceApplyResources = "FontData|";
            this.lblSymbol.Appearance = appearance1;
            resources.ApplyResources( this.lblSymbol, "lblSymbol" );
            this.lblSymbol.Name = "lblSymbol";
            // 
            // ckHeatflow
            // 
            resources.ApplyResources( this.ckHeatflow, "ckHeatflow" );
            this.ckHeatflow.BackColor = System.Drawing.Color.Transparent;
            this.ckHeatflow.BackColorInternal = System.Drawing.Color.Transparent;
            this.ckHeatflow.Name = "ckHeatflow";
            this.ckHeatflow.CheckedChanged += new System.EventHandler( this.DocumentChanged );
            // 
            // ckTemperature
            // 
            resources.ApplyResources( this.ckTemperature, "ckTemperature" );
            this.ckTemperature.BackColor = System.Drawing.Color.Transparent;
            this.ckTemperature.BackColorInternal = System.Drawing.Color.Transparent;
            this.ckTemperature.Name = "ckTemperature";
            this.ckTemperature.CheckedChanged += new System.EventHandler( this.DocumentChanged );
            // 
            // ckTurbulator
            // 
            resources.ApplyResources( this.ckTurbulator, "ckTurbulator" );
            this.ckTurbulator.BackColor = System.Drawing.Color.Transparent;
            this.ckTurbulator.BackColorInternal = System.Drawing.Color.Transparent;
            this.ckTurbulator.Name = "ckTurbulator";
            this.ckTurbulator.CheckedChanged += new System.EventHandler( this.DocumentChanged );
            // 
            // ckNumber
            // 
            resources.ApplyResources( this.ckNumber, "ckNumber" );
            this.ckNumber.BackColor = System.Drawing.Color.Transparent;
            this.ckNumber.BackColorInternal = System.Drawing.Color.Transparent;
            this.ckNumber.Name = "ckNumber";
            this.ckNumber.CheckedChanged += new System.EventHandler( this.DocumentChanged );
            // 
            // grpReportedBoundary
            // 
            this.grpReportedBoundary.Controls.Add( this.neSymbolHeight );
            this.grpReportedBoundary.Controls.Add( this.ulblSymbolHeight );
            this.grpReportedBoundary.Controls.Add( this.neTextHeight );
            this.grpReportedBoundary.Controls.Add( this.ulblTextHeight );
            resources.ApplyResources( this.grpReportedBoundary, "grpReportedBoundary" );
            this.grpReportedBoundary.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.grpReportedBoundary.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOnBorder;
            this.grpReportedBoundary.Name = "grpReportedBoundary";
            this.grpReportedBoundary.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
            // 
            // neSymbolHeight
            // 
            resources.ApplyResources( this.neSymbolHeight, "neSymbolHeight" );
            this.neSymbolHeight.BackColor = System.Drawing.Color.Transparent;
            this.neSymbolHeight.DecimalPlaces = 4;
            this.neSymbolHeight.LabelWidth = 40;
            this.neSymbolHeight.MaxValue = 10000;
            this.neSymbolHeight.MinValue = -10000;
            this.neSymbolHeight.Name = "neSymbolHeight";
            this.neSymbolHeight.Value = 1;
            this.neSymbolHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // ulblSymbolHeight
            // 
            appearance2.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources( appearance2, "appearance2" );
            resources.ApplyResources( appearance2.FontData, "appearance2.FontData" );
            appearance2.ForceApplyResources = "FontData|";
            this.ulblSymbolHeight.Appearance = appearance2;
            resources.ApplyResources( this.ulblSymbolHeight, "ulblSymbolHeight" );
            this.ulblSymbolHeight.Name = "ulblSymbolHeight";
            // 
            // neTextHeight
            // 
            resources.ApplyResources( this.neTextHeight, "neTextHeight" );
            this.neTextHeight.BackColor = System.Drawing.Color.Transparent;
            this.neTextHeight.DecimalPlaces = 4;
            this.neTextHeight.LabelWidth = 40;
            this.neTextHeight.MaxValue = 10000;
            this.neTextHeight.MinValue = -10000;
            this.neTextHeight.Name = "neTextHeight";
            this.neTextHeight.Value = 1;
            this.neTextHeight.ValueType = Brivelin.CyGUI.Controls.NumericValueType.Length;
            // 
            // ulblTextHeight
            // 
            appearance3.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources( appearance3, "appearance3" );
            resources.ApplyResources( appearance3.FontData, "appearance3.FontData" );
            appearance3.ForceApplyResources = "FontData|";
            this.ulblTextHeight.Appearance = appearance3;
            resources.ApplyResources( this.ulblTextHeight, "ulblTextHeight" );
            this.ulblTextHeight.Name = "ulblTextHeight";
            // 
            // BoundaryDrawPropsDlg
            // 
            resources.ApplyResources( this, "$this" );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add( this.grpReportedBoundary );
            this.Controls.Add( this.ugInsulationFlag );
            this.Name = "BoundaryDrawPropsDlg";
            this.ShowIcon = false;
            this.Controls.SetChildIndex( this.ugInsulationFlag, 0 );
            this.Controls.SetChildIndex( this.grpReportedBoundary, 0 );
            this.ugInsulationFlag.EndInit();
            this.ugInsulationFlag.ResumeLayout( false );
            this.frDrawProps.EndInit();
            this.frDrawProps.ResumeLayout( false );
            this.ckHeatflow.EndInit();
            this.ckTemperature.EndInit();
            this.ckTurbulator.EndInit();
            this.ckNumber.EndInit();
            this.grpReportedBoundary.EndInit();
            this.grpReportedBoundary.ResumeLayout( false );
            this.neSymbolHeight.EndInit();
            this.neTextHeight.EndInit();
            this.ResumeLayout( false );

        }

        #endregion

        /// <summary>
        /// Despite its name, this box holds the four check editors and the nested preview box.
        /// </summary>
        private Infragistics.Win.Misc.UltraGroupBox ugInsulationFlag;
        private Infragistics.Win.Misc.UltraGroupBox grpReportedBoundary;
        private Infragistics.Win.Misc.UltraLabel lblSymbol;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ckHeatflow;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ckTemperature;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ckTurbulator;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor ckNumber;
        private Infragistics.Win.Misc.UltraGroupBox frDrawProps;
        /// <summary>
        /// Copied to and from SymbolHeight by SetValuesToDialog and GetValuesFromDialog; editing it
        /// does not refresh the preview by itself.
        /// </summary>
        private Brivelin.CyGUI.Controls.NumericEditor neSymbolHeight;
        private Infragistics.Win.Misc.UltraLabel ulblSymbolHeight;
        private Brivelin.CyGUI.Controls.NumericEditor neTextHeight;
        private Infragistics.Win.Misc.UltraLabel ulblTextHeight;
    }
}
