/*
 * Lists the tools of the MDI parent's toolbar manager in a read-only grid. When the form loads,
 * FillGrid walks each tool, asks the MDI parent which toolbar setting it belongs to, and adds one
 * row per matched tool with its image, caption and setting name. The data source built in
 * InitializeComponent holds those rows and is bound to the grid. Errors are logged with their
 * stack trace, not shown.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Settings;
using Brivelin.PrilaZo;
using Infragistics.Win.UltraWinDataSource;
using Infragistics.Win.UltraWinToolbars;


namespace Brivelin.PlugIns.Diagnostics
{
    /// <summary>
    /// Zeigt in einem Fenster alle Tools nach Ihren in TollbarSettingsMan gespeicherten
    /// ToolbarSetting-Einordnungen.
    /// </summary>
    public class ToolShowTest : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;
        private Infragistics.Win.UltraWinGrid.UltraGrid uGrid;
        private Infragistics.Win.UltraWinDataSource.UltraDataSource UltraDataSource1;

        public ToolShowTest()
        {
            InitializeComponent();
        }

        /// <summary>
        /// FillGrid has its own catch, so this one only logs what escapes it; the form still opens
        /// either way.
        /// </summary>
        private void ToolShowTest_Load(object sender, EventArgs e)
        {
            try
            {
                FillGrid();
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        private void FillGrid()
        {
            try
            {
                // One variable is reused for every tool; the lookup fills it by ref, and it is
                // read only after a true result.
                eToolBarSetting toolbarSetting = default(eToolBarSetting);

                UltraToolbarsManager toolbarMan = Brivelin.CyCore.Application.MDIParent.MDIToolBarManager;
                foreach (Infragistics.Win.UltraWinToolbars.ToolBase tool in toolbarMan.Tools)
                {
                    // Tools the lookup does not find get no row.
                    if (Brivelin.CyCore.Application.MDIParent.FindToolInToolbarSettingMan(tool, ref toolbarSetting) == true)
                    {
                        #region image
                        // Cell indexes 0, 1 and 2 follow the Image, Caption and Category column
                        // order set in InitializeComponent.
                        UltraDataRow uDataRow = UltraDataSource1.Rows.Add();
                        object toolImageObject = tool.SharedProps.AppearancesSmall.Appearance.Image;
                        // The image is either an index into ImageListSmall or a Bitmap itself; any
                        // other value leaves the image cell empty.
                        if (toolImageObject is int)
                        {
                            Image toolImage = toolbarMan.ImageListSmall.Images[(int)toolImageObject];
                            uDataRow.SetCellValue(0, toolImage);
                        }
                        else if (toolImageObject is Bitmap)
                        {
                            uDataRow.SetCellValue(0, toolImageObject);
                        }

                        #endregion
                        #region caption
                        // Falls back to the plain caption when the customizer caption is null or
                        // empty.
                        string toolCaption = tool.SharedProps.CustomizerCaption;
                        if (String.IsNullOrEmpty(toolCaption))
                        {
                            toolCaption = tool.SharedProps.Caption;
                        }
                        uDataRow.SetCellValue(1, toolCaption);
                        #endregion
                        #region category

                        uDataRow.SetCellValue(2, toolbarSetting.ToString());

                        #endregion
                    }
                }
            }
            catch (Exception ex)
            {
                // An exception ends the loop, but rows already added stay in the grid.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The container is disposed only on an explicit Dispose, not from the finalizer.
            if (disposing == true)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn imageColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Image");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Caption");
            Infragistics.Win.UltraWinGrid.UltraGridColumn categoryColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Category");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn imageDataColumn = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("Image");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn1 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("Caption");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn2 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("Category");
            this.uGrid = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.UltraDataSource1 = new Infragistics.Win.UltraWinDataSource.UltraDataSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.uGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UltraDataSource1)).BeginInit();
            this.SuspendLayout();
            // 
            // uGrid
            // 
            this.uGrid.DataSource = this.UltraDataSource1;
            imageColumn.Header.TextOrientation = new Infragistics.Win.TextOrientationInfo(0, Infragistics.Win.TextFlowDirection.Horizontal);
            imageColumn.Header.VisiblePosition = 0;
            appearance1.TextHAlignAsString = "Center";
            imageColumn.MergedCellAppearance = appearance1;
            imageColumn.Width = 52;
            ultraGridColumn1.Header.VisiblePosition = 1;
            ultraGridColumn1.Width = 187;
            categoryColumn.Header.VisiblePosition = 2;
            categoryColumn.Width = 187;
            ultraGridBand1.Columns.AddRange(new object[] {
            imageColumn,
            ultraGridColumn1,
            categoryColumn});
            ultraGridBand1.MaxRows = 1000;
            this.uGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.uGrid.DisplayLayout.EmptyRowSettings.Style = Infragistics.Win.UltraWinGrid.EmptyRowStyle.PrefixWithEmptyCell;
            this.uGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.uGrid.DisplayLayout.MaxRowScrollRegions = 1;
            this.uGrid.DisplayLayout.NewBandLoadStyle = Infragistics.Win.UltraWinGrid.NewBandLoadStyle.Hide;
            this.uGrid.DisplayLayout.NewColumnLoadStyle = Infragistics.Win.UltraWinGrid.NewColumnLoadStyle.Hide;
            this.uGrid.DisplayLayout.Override.FixedRowIndicator = Infragistics.Win.UltraWinGrid.FixedRowIndicator.None;
            this.uGrid.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.uGrid.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.uGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.uGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.uGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.uGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uGrid.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.uGrid.Location = new System.Drawing.Point(0, 0);
            this.uGrid.Name = "uGrid";
            this.uGrid.Size = new System.Drawing.Size(428, 341);
            this.uGrid.TabIndex = 0;
            this.uGrid.UseAppStyling = false;
            // 
            // UltraDataSource1
            // 
            this.UltraDataSource1.AllowDelete = false;
            this.UltraDataSource1.Band.AllowAdd = Infragistics.Win.DefaultableBoolean.False;
            imageDataColumn.DataType = typeof(System.Drawing.Bitmap);
            imageDataColumn.ReadOnly = Infragistics.Win.DefaultableBoolean.True;
            ultraDataColumn1.ReadOnly = Infragistics.Win.DefaultableBoolean.True;
            ultraDataColumn2.ReadOnly = Infragistics.Win.DefaultableBoolean.True;
            this.UltraDataSource1.Band.Columns.AddRange(new object[] {
            imageDataColumn,
            ultraDataColumn1,
            ultraDataColumn2});
            this.UltraDataSource1.ReadOnly = true;
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(428, 341);
            this.Controls.Add(this.uGrid);
            this.Name = "Form1";
            this.Text = "Test Dialog";
            this.Load += new System.EventHandler(this.ToolShowTest_Load);
            ((System.ComponentModel.ISupportInitialize)(this.uGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UltraDataSource1)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
