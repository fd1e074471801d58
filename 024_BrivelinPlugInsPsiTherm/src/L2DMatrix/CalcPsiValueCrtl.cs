/*
 * Shows four tabbed psi value tables on a fixed-width left panel beside a detail view on the
 * right. The constructor hooks the view's PMEvent, and each time it fires the handler limits the
 * visible element types and sets the drawing mode for the matrix calculation. UpdateDialogData
 * takes the room matrix from the PsiDetailView found for this control, makes sure four psi value
 * lists exist, binds one list to each table and passes the refresh on. A tab change marks only the
 * table on the selected tab as on top.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.PrilaZo;
using Brivelin.CyGUI;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.CyCore.Text;
using Brivelin.CyCore.Measurement;
using Brivelin.CyCore;
using Brivelin.CyMath;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.Misc;

namespace Brivelin.PlugIns.PsiTherm.L2DMatrix
{
    public class CalcPsiValueCrtl : UserControl
    {
        /// <summary>
        /// Guard for UpdateDialogData: while it is true, a call returns at once. It is reset both
        /// on normal completion and in the catch block.
        /// </summary>
        private bool _updateData = false;

        private IContainer components = null;
        private SplitContainer splitContainer1;
        private UltraGroupBox ultraGroupBox1;
        private L2DView cV;

        /// <summary>The detail view the psi value tables highlight their rooms and sections in.</summary>
        internal L2DView BoundaryView { get { return cV; } }
        private UltraTabControl ultraTabControl1;
        private UltraTabSharedControlsPage ultraTabSharedControlsPage1;
        private UltraTabPageControl ultraTabPageControl1;
        private UltraTabPageControl ultraTabPageControl2;
        private UltraTabPageControl ultraTabPageControl3;
        private UltraTabPageControl ultraTabPageControl4;
        private TablesPsiValueCrtl tablesPsiValueCrtl1;
        private TablesPsiValueCrtl tablesPsiValueCrtl2;
        private TablesPsiValueCrtl tablesPsiValueCrtl3;
        private TablesPsiValueCrtl tablesPsiValueCrtl4;

        public CalcPsiValueCrtl()
        {
            InitializeComponent();
            // This runs after InitializeComponent because cV is only created there; subscribing
            // earlier would dereference null.
            cV.PMEventHandler+=new L2DView.PMEvent(cV_VisibilityChanged);
        }

        /// <summary>
        /// Either argument may be null and each is handled on its own. SetNoTypesVisible has to run
        /// first, because calling it afterwards would hide the seven types enabled below.
        /// </summary>
        private void cV_VisibilityChanged(Visibility visibility, PsiDetailProperties psiProperties)
        {
            if (visibility != null)
            {
                visibility.SetNoTypesVisible();

                visibility.SetBaseObjectTypeVisible(typeof(SuperElementPoly));
                visibility.SetBaseObjectTypeVisible(typeof(SuperElementRect));
                visibility.SetBaseObjectTypeVisible(typeof(SuperCrossSecElement));
                visibility.SetBaseObjectTypeVisible(typeof(UValueSectionElement));
                visibility.SetBaseObjectTypeVisible(typeof(BText));
                visibility.SetBaseObjectTypeVisible(typeof(BMeasure));
                visibility.SetBaseObjectTypeVisible(typeof(BMeasureText));
            }

            if (psiProperties != null)
            {
                psiProperties.SetDrawingElementsModus((int)ePsiThermDrawElementModus.L2DMatrixCalculation);
            }
        }

        /// <summary>
        /// All four flags are cleared first, so at most one table is on top afterwards. Index 0
        /// maps to table 1 ("Psi 1"), and an index outside 0 to 3 leaves all four false.
        /// </summary>
        private void ultraTabControl1_SelectedTabChanged(object sender, SelectedTabChangedEventArgs e)
        {
            this.tablesPsiValueCrtl1.IsOnTop = false;
            this.tablesPsiValueCrtl2.IsOnTop = false;
            this.tablesPsiValueCrtl3.IsOnTop = false;
            this.tablesPsiValueCrtl4.IsOnTop = false;

            switch (e.Tab.Index)
            {
                case 0:
                    this.tablesPsiValueCrtl1.IsOnTop = true;
                    break;
                case 1:
                    this.tablesPsiValueCrtl2.IsOnTop = true;
                    break;
                case 2:
                    this.tablesPsiValueCrtl3.IsOnTop = true;
                    break;
                case 3:
                    this.tablesPsiValueCrtl4.IsOnTop = true;
                    break;
            }
        }

        private void CalcPsiValueCrtl_Leave(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// With true, only the lookup and the flag handling run and no table is touched. With
        /// false, a list count of, say, 2 triggers InitPsiValueList before indexes 0 to 3 are read.
        /// </summary>
        public void UpdateDialogData(bool updateDialogData)
        {
            try
            {
                if (this._updateData)
                    return;

                PsiDetailView dlg = PsiDetailView.FromControl(this);
                // Returning here, before the flag is set, leaves it false for later calls.
                if (dlg == null)
                    return;
                L2DRoomMatrix matrix = dlg.PsiDetailElement.PsiProps.RoomMatrix;
                this._updateData = true;

                if (!updateDialogData)
                {
                    if (matrix.PsiValueList.Count < 4)
                        matrix.InitPsiValueList();
                    this.tablesPsiValueCrtl1.PsiData = matrix.PsiValueList[0];
                    this.tablesPsiValueCrtl2.PsiData = matrix.PsiValueList[1];
                    this.tablesPsiValueCrtl3.PsiData = matrix.PsiValueList[2];
                    this.tablesPsiValueCrtl4.PsiData = matrix.PsiValueList[3];

                    this.tablesPsiValueCrtl1.UpdateDialogData(updateDialogData);
                    this.tablesPsiValueCrtl2.UpdateDialogData(updateDialogData);
                    this.tablesPsiValueCrtl3.UpdateDialogData(updateDialogData);
                    this.tablesPsiValueCrtl4.UpdateDialogData(updateDialogData);
                }

                this._updateData = false;
            }
            catch (Exception ex)
            {
                // Only the stack trace is logged, at Debug level. Resetting the flag keeps later
                // calls from being blocked for good.
                Logging.Log(this, ex.StackTrace, LoggingType.Debug);
                this._updateData = false;
            }
        }

        /// <summary>
        /// Returns the same view as BoundaryView.
        /// </summary>
        internal L2DView c_
        {
            get { return this.cV; }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The tab pages that are not shown sit at -10000, -10000. The split container keeps Panel1
        /// fixed at 402 pixels while the Detail group box takes the rest. SelectedTabChanged and
        /// Leave are wired here.
        /// </summary>
        private void InitializeComponent()
        {
            UltraTab ultraTab1 = new UltraTab();
            UltraTab ultraTab2 = new UltraTab();
            UltraTab ultraTab3 = new UltraTab();
            UltraTab ultraTab4 = new UltraTab();
            this.ultraTabPageControl1 = new UltraTabPageControl();
            this.tablesPsiValueCrtl1 = new TablesPsiValueCrtl();
            this.ultraTabPageControl2 = new UltraTabPageControl();
            this.tablesPsiValueCrtl2 = new TablesPsiValueCrtl();
            this.ultraTabPageControl3 = new UltraTabPageControl();
            this.tablesPsiValueCrtl3 = new TablesPsiValueCrtl();
            this.ultraTabPageControl4 = new UltraTabPageControl();
            this.tablesPsiValueCrtl4 = new TablesPsiValueCrtl();
            this.splitContainer1 = new SplitContainer();
            this.ultraTabControl1 = new UltraTabControl();
            this.ultraTabSharedControlsPage1 = new UltraTabSharedControlsPage();
            this.ultraGroupBox1 = new UltraGroupBox();
            this.cV = new L2DView();
            this.ultraTabPageControl1.SuspendLayout();
            this.ultraTabPageControl2.SuspendLayout();
            this.ultraTabPageControl3.SuspendLayout();
            this.ultraTabPageControl4.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((ISupportInitialize)(this.ultraTabControl1)).BeginInit();
            this.ultraTabControl1.SuspendLayout();
            ((ISupportInitialize)(this.ultraGroupBox1)).BeginInit();
            this.ultraGroupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // ultraTabPageControl1
            // 
            this.ultraTabPageControl1.Controls.Add(this.tablesPsiValueCrtl1);
            this.ultraTabPageControl1.Location = new Point(1, 22);
            this.ultraTabPageControl1.Name = "ultraTabPageControl1";
            this.ultraTabPageControl1.Size = new Size(400, 453);
            // 
            // tablesPsiValueCrtl1
            // 
            this.tablesPsiValueCrtl1.BackColor = Color.Transparent;
            this.tablesPsiValueCrtl1.Dock = DockStyle.Fill;
            this.tablesPsiValueCrtl1.IsOnTop = false;
            this.tablesPsiValueCrtl1.Location = new Point(0, 0);
            this.tablesPsiValueCrtl1.Name = "tablesPsiValueCrtl1";
            this.tablesPsiValueCrtl1.PsiData = null;
            this.tablesPsiValueCrtl1.Size = new Size(400, 453);
            this.tablesPsiValueCrtl1.TabIndex = 0;
            // 
            // ultraTabPageControl2
            // 
            this.ultraTabPageControl2.Controls.Add(this.tablesPsiValueCrtl2);
            this.ultraTabPageControl2.Location = new Point(-10000, -10000);
            this.ultraTabPageControl2.Name = "ultraTabPageControl2";
            this.ultraTabPageControl2.Size = new Size(400, 453);
            // 
            // tablesPsiValueCrtl2
            // 
            this.tablesPsiValueCrtl2.BackColor = Color.Transparent;
            this.tablesPsiValueCrtl2.Dock = DockStyle.Fill;
            this.tablesPsiValueCrtl2.IsOnTop = false;
            this.tablesPsiValueCrtl2.Location = new Point(0, 0);
            this.tablesPsiValueCrtl2.Name = "tablesPsiValueCrtl2";
            this.tablesPsiValueCrtl2.PsiData = null;
            this.tablesPsiValueCrtl2.Size = new Size(400, 453);
            this.tablesPsiValueCrtl2.TabIndex = 0;
            // 
            // ultraTabPageControl3
            // 
            this.ultraTabPageControl3.Controls.Add(this.tablesPsiValueCrtl3);
            this.ultraTabPageControl3.Location = new Point(-10000, -10000);
            this.ultraTabPageControl3.Name = "ultraTabPageControl3";
            this.ultraTabPageControl3.Size = new Size(400, 453);
            // 
            // tablesPsiValueCrtl3
            // 
            this.tablesPsiValueCrtl3.BackColor = Color.Transparent;
            this.tablesPsiValueCrtl3.Dock = DockStyle.Fill;
            this.tablesPsiValueCrtl3.IsOnTop = false;
            this.tablesPsiValueCrtl3.Location = new Point(0, 0);
            this.tablesPsiValueCrtl3.Name = "tablesPsiValueCrtl3";
            this.tablesPsiValueCrtl3.PsiData = null;
            this.tablesPsiValueCrtl3.Size = new Size(400, 453);
            this.tablesPsiValueCrtl3.TabIndex = 0;
            // 
            // ultraTabPageControl4
            // 
            this.ultraTabPageControl4.Controls.Add(this.tablesPsiValueCrtl4);
            this.ultraTabPageControl4.Location = new Point(-10000, -10000);
            this.ultraTabPageControl4.Name = "ultraTabPageControl4";
            this.ultraTabPageControl4.Size = new Size(400, 453);
            // 
            // tablesPsiValueCrtl4
            // 
            this.tablesPsiValueCrtl4.BackColor = Color.Transparent;
            this.tablesPsiValueCrtl4.Dock = DockStyle.Fill;
            this.tablesPsiValueCrtl4.IsOnTop = false;
            this.tablesPsiValueCrtl4.Location = new Point(0, 0);
            this.tablesPsiValueCrtl4.Name = "tablesPsiValueCrtl4";
            this.tablesPsiValueCrtl4.PsiData = null;
            this.tablesPsiValueCrtl4.Size = new Size(400, 453);
            this.tablesPsiValueCrtl4.TabIndex = 0;
            // 
            // splitContainer1
            // 
            this.splitContainer1.Dock = DockStyle.Fill;
            this.splitContainer1.FixedPanel = FixedPanel.Panel1;
            this.splitContainer1.Location = new Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Panel1.Controls.Add(this.ultraTabControl1);
            this.splitContainer1.Panel2.Controls.Add(this.ultraGroupBox1);
            this.splitContainer1.Size = new Size(748, 476);
            this.splitContainer1.SplitterDistance = 402;
            this.splitContainer1.TabIndex = 5;
            this.splitContainer1.TabStop = false;
            // 
            // ultraTabControl1
            // 
            this.ultraTabControl1.Controls.Add(this.ultraTabSharedControlsPage1);
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControl1);
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControl2);
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControl3);
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControl4);
            this.ultraTabControl1.Dock = DockStyle.Fill;
            this.ultraTabControl1.Location = new Point(0, 0);
            this.ultraTabControl1.Name = "ultraTabControl1";
            this.ultraTabControl1.SharedControlsPage = this.ultraTabSharedControlsPage1;
            this.ultraTabControl1.Size = new Size(402, 476);
            this.ultraTabControl1.TabIndex = 0;
            ultraTab1.TabPage = this.ultraTabPageControl1;
            ultraTab1.Text = "Psi 1";
            ultraTab2.TabPage = this.ultraTabPageControl2;
            ultraTab2.Text = "Psi 2";
            ultraTab3.TabPage = this.ultraTabPageControl3;
            ultraTab3.Text = "Psi 3";
            ultraTab4.TabPage = this.ultraTabPageControl4;
            ultraTab4.Text = "Psi 4";
            this.ultraTabControl1.Tabs.AddRange(new UltraTab[] {
            ultraTab1,
            ultraTab2,
            ultraTab3,
            ultraTab4});
            this.ultraTabControl1.ViewStyle = Infragistics.Win.UltraWinTabControl.ViewStyle.Office2007;
            this.ultraTabControl1.SelectedTabChanged += new SelectedTabChangedEventHandler(this.ultraTabControl1_SelectedTabChanged);
            // 
            // ultraTabSharedControlsPage1
            // 
            this.ultraTabSharedControlsPage1.Location = new Point(-10000, -10000);
            this.ultraTabSharedControlsPage1.Name = "ultraTabSharedControlsPage1";
            this.ultraTabSharedControlsPage1.Size = new Size(400, 453);
            // 
            // ultraGroupBox1
            // 
            this.ultraGroupBox1.Controls.Add(this.cV);
            this.ultraGroupBox1.Dock = DockStyle.Fill;
            this.ultraGroupBox1.Location = new Point(0, 0);
            this.ultraGroupBox1.Name = "ultraGroupBox1";
            this.ultraGroupBox1.Size = new Size(342, 476);
            this.ultraGroupBox1.TabIndex = 2;
            this.ultraGroupBox1.Text = "Detail";
            this.ultraGroupBox1.ViewStyle = GroupBoxViewStyle.Office2007;
            // 
            // cV
            // 
            this.cV.BackColor = Color.White;
            this.cV.Dock = DockStyle.Fill;
            this.cV.Location = new Point(3, 16);
            this.cV.Name = "cV";
            this.cV.Size = new Size(336, 457);
            this.cV.TabIndex = 0;
            // 
            // CalcPsiValueCrtl
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Name = "CalcPsiValueCrtl";
            this.Size = new Size(748, 476);
            this.Leave += new EventHandler(this.CalcPsiValueCrtl_Leave);
            this.ultraTabPageControl1.ResumeLayout(false);
            this.ultraTabPageControl2.ResumeLayout(false);
            this.ultraTabPageControl3.ResumeLayout(false);
            this.ultraTabPageControl4.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            ((ISupportInitialize)(this.ultraTabControl1)).EndInit();
            this.ultraTabControl1.ResumeLayout(false);
            ((ISupportInitialize)(this.ultraGroupBox1)).EndInit();
            this.ultraGroupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
