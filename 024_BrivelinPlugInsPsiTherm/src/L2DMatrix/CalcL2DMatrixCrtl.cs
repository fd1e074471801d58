using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.PlugIns.PsiTherm.Elements;
using System.Globalization;
using System.Threading;
using Brivelin.CyCore.Text;
using System.Drawing;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.MeltaBex;
using Infragistics.Shared;
using Brivelin.PrilaZo;
using Infragistics.Win;

namespace Brivelin.PlugIns.PsiTherm.L2DMatrix
{
    /// <summary>
    /// Panel that shows the room heat-flow matrix in a grid and highlights the clicked room and its
    /// boundaries in the 2D view.
    /// </summary>
    public class CalcL2DMatrixCrtl : UserControl
    {
        #region Member variablen

        private bool m_bActualizeDialog = false;
        private PsiColorElement m_RoomColorImage = null;

        #endregion

        #region Konstruktor

        public CalcL2DMatrixCrtl()
        {
            InitializeComponent();
            this.m_MeltaBexCtrl.NewView += new L2DView.NewViewHandler(this.OnNewView);
            this.m_MeltaBexCtrl.PMEventHandler += new L2DView.PMEvent(this.InitMeltaBex);
        }

        #region Dialog Private

        
        private void OnNewView(PsiDetailView newView)
        {
            CalcL2DMatrixCrtl.InitDataGridView(newView, this, m_DataGridView, m_RoomColumn);
        }

        private static void InitDataGridView(PsiDetailView newView, Control parent, DataGridView dataGridView, DataGridViewTextBoxColumn roomColumn)
        {
            try
            {
                // The change applies to the whole current thread's number format, not only this
                // grid, and is skipped when the format is read-only.
                NumberFormatInfo culture = Thread.CurrentThread.CurrentCulture.NumberFormat;
                if (!culture.IsReadOnly)
                {
                    culture.NumberDecimalDigits = 4;
                }

                L2DRoomMatrix roomMatrix = PsiDetailView.FromControl(parent).PsiDetailElement.PsiProps.RoomMatrix;

                dataGridView.Columns.Clear();

                // The room column goes first, so heat flow i of a row sits in cell i + 1; every
                // handler here relies on this offset.
                int pos = dataGridView.Columns.Add(roomColumn);

                foreach (L2DRoomData roomData in roomMatrix.RoomList)
                {
                    DataGridViewTextBoxColumn newColumn = new DataGridViewTextBoxColumn();
                    newColumn.FillWeight = 25.0f; 
                    newColumn.HeaderText = roomData.RoomID.ToString();
                    newColumn.Name = "m_Room" + roomData.RoomID.ToString();
                    newColumn.Width = 60;
                    pos = dataGridView.Columns.Add(newColumn);
                }

                bool emptyHeatFlow = roomMatrix.IsEmptyHeatflow;
                dataGridView.Rows.Clear();

                // Rows are cleared and added in room-list order, so a row index equals the room's
                // position in RoomList.
                foreach (L2DRoomData roomData in roomMatrix.RoomList)
                {
                    int newRowIndex = dataGridView.Rows.Add();
                    DataGridViewRow newRow = dataGridView.Rows[newRowIndex];
                    newRow.Tag = roomData;

                    newRow.Cells[0].Value = roomData.RoomID.ToString();
                    newRow.Cells[0].ReadOnly = true;

                    // Before the matrix is calculated, rows keep only the room ID and the
                    // heat-flow cells stay empty.
                    if (!emptyHeatFlow)
                    {
                        for (int i = 0; i < roomData.HeatFlowList.Count; i++)
                        {
                            // The diagonal (a room against itself) is blue and every other cell is
                            // red; with three rooms, row 1 makes cell 2 blue and cells 1 and 3
                            // red.
                            if (i == newRowIndex)
                            {
                                newRow.Cells[i + 1].Style.ForeColor = Color.Blue;
                            }
                            else
                            {
                                newRow.Cells[i + 1].Style.ForeColor = Color.Red;
                            }

                            newRow.Cells[i + 1].Value = string.Format("{0:####F4}", roomData.HeatFlowList[i]);
                            newRow.Cells[i + 1].ReadOnly = true;
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                Logging.Log(parent, exc.StackTrace, LoggingType.Error); 
            }
        }

        /// <summary>
        /// Row and column come straight from the grid, so column 0 means the room ID cell and
        /// carries no neighbour.
        /// </summary>
        private void DataGridView1_CellClick(int rowIndex, int columnIndex)
        {
            try
            {
                // m_RoomColorImage is only created in InitMeltaBex; until then a click does nothing.
                if (m_RoomColorImage == null)
                {
                    return;
                }

                PsiDetailView psiView = PsiDetailView.FromControl(this);
                L2DRoomMatrix roomMatrix = psiView.PsiDetailElement.PsiProps.RoomMatrix;

                // Farbe löschen
                foreach (BoundaryElement curElement in psiView.BoundaryElementList)
                {
                    m_MeltaBexCtrl.View2DRemoved(curElement);
                }

                // The room fill is shown only once the matrix is calculated; otherwise the fill is
                // detached and removed from the view.
                if (!roomMatrix.IsEmptyHeatflow)
                {
                    m_RoomColorImage.OwnPlot = roomMatrix.RoomList[rowIndex].FemPlot;
                    m_RoomColorImage.OwnDrawFillTransparentFactor = 0.5;

                    m_MeltaBexCtrl.View2DInserted(m_RoomColorImage);
                }
                else
                {
                    m_RoomColorImage.OwnPlot = null;

                    m_MeltaBexCtrl.View2DRemoved(m_RoomColorImage);
                }

                // Column index minus one selects the neighbour in NeigIdList, matching the offset
                // set up in InitDataGridView.
                if (columnIndex > 0)
                {
                    try
                    {
                        int roomNumber = roomMatrix.RoomList[rowIndex].NeigIdList[columnIndex - 1];

                        // On the diagonal the room's own boundaries are shown instead of a
                        // neighbour's.
                        if (rowIndex == columnIndex - 1)
                        {
                            roomNumber = roomMatrix.RoomList[rowIndex].RoomID;
                        }

                        foreach (BoundaryElement curElement in psiView.BoundaryElementList)
                        {
                            if (curElement.BoundProps.RoomNumber == roomNumber)
                            {
                                m_MeltaBexCtrl.View2DInserted(curElement);
                            }
                        }
                    }
                    catch { }

                }

                m_MeltaBexCtrl.Refresh();
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }
        }

        #endregion

        #region Property

        /// <summary>
        /// Rebuilds the grid and reselects the first row only when updateDialogData is false;
        /// m_bActualizeDialog blocks re-entry while this runs.
        /// </summary>
        public void UpdateDialogData(bool updateDialogData)
        {
            try
            {
                // Dialog entsprechend aktualisieren
                if (m_bActualizeDialog)
                {
                    return;
                }

                PsiDetailView psiView = PsiDetailView.FromControl(this);
                if (psiView == null)
                {
                    return;
                }

                m_bActualizeDialog = true;
                if (!updateDialogData)
                {
                    this.OnNewView(psiView);
                    // Row 0, column 0 highlights the first room without selecting any neighbour.
                    this.DataGridView1_CellClick(0, 0);
                }

                m_bActualizeDialog = false;
            }
            catch (Exception exc)
            {
                Logging.Log(this, exc.StackTrace, LoggingType.Error);
                // The guard flag is reset here too, so an exception does not block later updates.
                m_bActualizeDialog = false;
            }
        }

        /// <summary>
        /// Limits the view to super elements and text and draws all super elements as one picture
        /// before the room fill image is created.
        /// </summary>
        private void InitMeltaBex(Brivelin.CyCore.Visibility curVisibility, PsiDetailProperties curDetailProperties)
        {
            if (curVisibility != null)
            {
                curVisibility.SetNoTypesVisible();
                curVisibility.SetBaseObjectTypeVisible(typeof(SuperElementPoly));
                curVisibility.SetBaseObjectTypeVisible(typeof(SuperCrossSecElement));
                curVisibility.SetBaseObjectTypeVisible(typeof(SuperElementRect));
                curVisibility.SetBaseObjectTypeVisible(typeof(BText));
            }

            if (curDetailProperties != null)
            {
                curDetailProperties.SetDrawingElementsModus((int)ePsiThermDrawElementModus.OnePictureForAllSuperElements);
            }

            PsiDetailView psiView = PsiDetailView.FromControl(this);
            if (psiView != null)
            {
                PsiColorProperties roomColorProperties = new PsiColorProperties(typeof(PsiColorElement), 0);
                m_RoomColorImage = new PsiColorElement(psiView.PsiDetailElement.Document, roomColorProperties);
                m_RoomColorImage.IsViewSpecific = true;

                // Applies the initial highlight as soon as the fill image exists.
                this.DataGridView1_CellClick(0,0);
            }
        }

        private void SetAvailability()
        {
            PsiDetailView psiView = PsiDetailView.FromControl(this);
            if (psiView == null)
            {
                return;
            }

            // The label is cleared on every call and set again only while the heat flow is still
            // empty.
            m_CalculateInformationLabel.Text = "";
            if (psiView.PsiDetailElement.PsiProps.RoomMatrix.IsEmptyHeatflow)
            {
                m_CalculateInformationLabel.Text = ResourceHelper.GetString("IDS_L2DMatrixCalculate");
            }
        }
        #endregion

        #region Actions
        /// <summary>
        /// This is wired to the control's Layout event, so the notice is refreshed on every layout
        /// pass.
        /// </summary>
        private void UltraGroupBox1_PaintingClientArea(object sender, LayoutEventArgs e)
        {
            try
            {
                this.SetAvailability();
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }
        }

        private void m_DataGridView_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            this.DataGridView1_CellClick(e.RowIndex, e.ColumnIndex);
        }

        private void m_ShowCalculationProtocol_Click(object sender, EventArgs args)
        {
            try
            {
                PsiDetailView psiView = PsiDetailView.FromControl(this);
                if (psiView != null)
                {
                    psiView.PsiDetailElement.ShowCalculationProtocol();
                }
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }
        }

        private void m_ComputeMatrix_Click(object sender, EventArgs e)
        {
            try
            {
                PsiDetailView psiView = PsiDetailView.FromControl(this);
                // Es wird direkt berechnet
                psiView.PsiDetailElement.PsiProps.CalcWithFemCalculation = true;
                psiView.PsiDetailElement.ExternCalc(psiView.View, false);
                CalcL2DMatrixCrtl.InitDataGridView(psiView, this, m_DataGridView, m_RoomColumn);
                SetAvailability();
            }
            catch (Exception exception)
            {
                // Any failure during calculation or rebuild is reported to the user as well as
                // logged.
                DialogResult result = MessageBox.Show(ResourceHelper.GetString("IDS_L2DMMatrixCompute"));
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }

        }
        #endregion
        #endregion

        #region TombstoneAutoGenerated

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

        private void InitializeComponent()
        {
            Infragistics.Win.Appearance appearanceBase1 = new Infragistics.Win.Appearance();
            this.m_SplitContainter = new System.Windows.Forms.SplitContainer();
            this.m_ShowCalculationProtocol = new Infragistics.Win.Misc.UltraButton();
            this.m_ComputeMatrix = new Infragistics.Win.Misc.UltraButton();
            this.m_Commands = new Infragistics.Win.Misc.UltraGroupBox();
            this.m_DataGridView = new System.Windows.Forms.DataGridView();
            this.m_RoomColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.m_HeatFlowColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.m_GroupBox = new Infragistics.Win.Misc.UltraGroupBox();
            this.m_CalculateInformationLabel = new Infragistics.Win.Misc.UltraLabel();
            this.m_MeltaBexCtrl = new L2DView();
            this.m_SplitContainter.Panel1.SuspendLayout();
            this.m_SplitContainter.Panel2.SuspendLayout();
            this.m_SplitContainter.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_Commands)).BeginInit();
            this.m_Commands.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_DataGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_GroupBox)).BeginInit();
            this.m_GroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_SplitContainter
            // 
            this.m_SplitContainter.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_SplitContainter.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.m_SplitContainter.Location = new System.Drawing.Point(0, 0);
            this.m_SplitContainter.Name = "m_SplitContainter";
            // 
            // m_SplitContainter.Panel1
            // 
            this.m_SplitContainter.Panel1.Controls.Add(this.m_CalculateInformationLabel);
            this.m_SplitContainter.Panel1.Controls.Add(this.m_ShowCalculationProtocol);
            this.m_SplitContainter.Panel1.Controls.Add(this.m_ComputeMatrix);
            this.m_SplitContainter.Panel1.Controls.Add(this.m_Commands);
            // 
            // m_SplitContainter.Panel2
            // 
            this.m_SplitContainter.Panel2.Controls.Add(this.m_GroupBox);
            this.m_SplitContainter.Size = new System.Drawing.Size(748, 476);
            this.m_SplitContainter.SplitterDistance = 375;
            this.m_SplitContainter.TabIndex = 4;
            this.m_SplitContainter.TabStop = false;
            // 
            // m_ShowCalculationProtocol
            // 
            this.m_ShowCalculationProtocol.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            this.m_ShowCalculationProtocol.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.m_ShowCalculationProtocol.Location = new System.Drawing.Point(189, 13);
            this.m_ShowCalculationProtocol.Name = "m_ShowCalculationProtocol";
            this.m_ShowCalculationProtocol.Size = new System.Drawing.Size(180, 33);
            this.m_ShowCalculationProtocol.TabIndex = 5;
            this.m_ShowCalculationProtocol.Text = "Protokoll anzeigen";
            this.m_ShowCalculationProtocol.Click += new System.EventHandler(this.m_ShowCalculationProtocol_Click);
            // 
            // m_ComputeMatrix
            // 
            this.m_ComputeMatrix.Location = new System.Drawing.Point(6, 13);
            this.m_ComputeMatrix.Name = "m_ComputeMatrix";
            this.m_ComputeMatrix.Size = new System.Drawing.Size(166, 33);
            this.m_ComputeMatrix.TabIndex = 4;
            this.m_ComputeMatrix.Text = "l2DRoomMatrix)";
            this.m_ComputeMatrix.Click += new System.EventHandler(this.m_ComputeMatrix_Click);
            // 
            // m_Commands
            // 
            this.m_Commands.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.m_Commands.Controls.Add(this.m_DataGridView);
            this.m_Commands.Location = new System.Drawing.Point(6, 78);
            this.m_Commands.Name = "m_Commands";
            this.m_Commands.Size = new System.Drawing.Size(366, 392);
            this.m_Commands.TabIndex = 1;
            this.m_Commands.Text = "Results:";
            // 
            // m_DataGridView
            // 
            this.m_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.m_DataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.m_RoomColumn,
            this.m_HeatFlowColumn});
            this.m_DataGridView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_DataGridView.Location = new System.Drawing.Point(3, 16);
            this.m_DataGridView.Name = "m_DataGridView";
            this.m_DataGridView.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None;
            this.m_DataGridView.RowHeadersVisible = false;
            this.m_DataGridView.Size = new System.Drawing.Size(360, 373);
            this.m_DataGridView.TabIndex = 1;
            this.m_DataGridView.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.m_DataGridView_CellClick);
            // 
            // m_RoomColumn
            // 
            this.m_RoomColumn.FillWeight = 50F;
            this.m_RoomColumn.HeaderText = "Room";
            this.m_RoomColumn.Name = "m_RoomColumn";
            this.m_RoomColumn.ReadOnly = true;
            this.m_RoomColumn.Width = 50;
            // 
            // m_HeatFlowColumn
            // 
            this.m_HeatFlowColumn.FillWeight = 60F;
            this.m_HeatFlowColumn.HeaderText = "W/K";
            this.m_HeatFlowColumn.Name = "m_HeatFlowColumn";
            this.m_HeatFlowColumn.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.m_HeatFlowColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.m_HeatFlowColumn.Width = 60;
            // 
            // m_GroupBox
            // 
            this.m_GroupBox.Controls.Add(this.m_MeltaBexCtrl);
            this.m_GroupBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_GroupBox.Location = new System.Drawing.Point(0, 0);
            this.m_GroupBox.Name = "m_GroupBox";
            this.m_GroupBox.Size = new System.Drawing.Size(369, 476);
            this.m_GroupBox.TabIndex = 2;
            this.m_GroupBox.Text = "MeltaBexCtrl";
            // 
            // m_CalculateInformationLabel
            // 
            this.m_CalculateInformationLabel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right));
            appearanceBase1.ForeColor = System.Drawing.Color.Red;
            appearanceBase1.TextVAlignAsString = "Middle";
            this.m_CalculateInformationLabel.Appearance = appearanceBase1;
            this.m_CalculateInformationLabel.Font = new System.Drawing.Font("Segoe UI", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.m_CalculateInformationLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.m_CalculateInformationLabel.Location = new System.Drawing.Point(9, 52);
            this.m_CalculateInformationLabel.Name = "m_CalculateInformationLabel";
            this.m_CalculateInformationLabel.Size = new System.Drawing.Size(360, 20);
            this.m_CalculateInformationLabel.TabIndex = 12;
            this.m_CalculateInformationLabel.Text = "Please calculate the HeatFlow Matrix";
            this.m_CalculateInformationLabel.UseAppStyling = false;
            // 
            // m_MeltaBexCtrl
            // 
            this.m_MeltaBexCtrl.BackColor = System.Drawing.Color.White;
            this.m_MeltaBexCtrl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_MeltaBexCtrl.Location = new System.Drawing.Point(3, 16);
            this.m_MeltaBexCtrl.Name = "m_MeltaBexCtrl";
            this.m_MeltaBexCtrl.Size = new System.Drawing.Size(363, 457);
            this.m_MeltaBexCtrl.TabIndex = 0;
            // 
            // CalcL2DMatrixCrtl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.m_SplitContainter);
            this.Name = "CalcL2DMatrixCrtl";
            this.Size = new System.Drawing.Size(748, 476);
            this.Layout += new System.Windows.Forms.LayoutEventHandler(this.UltraGroupBox1_PaintingClientArea);
            this.m_SplitContainter.Panel1.ResumeLayout(false);
            this.m_SplitContainter.Panel2.ResumeLayout(false);
            this.m_SplitContainter.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_Commands)).EndInit();
            this.m_Commands.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_DataGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.m_GroupBox)).EndInit();
            this.m_GroupBox.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private IContainer components;
        private SplitContainer m_SplitContainter;
        private Infragistics.Win.Misc.UltraGroupBox m_Commands;
        private Infragistics.Win.Misc.UltraButton m_ComputeMatrix;
        private Infragistics.Win.Misc.UltraButton m_ShowCalculationProtocol;
        private DataGridView m_DataGridView;
        private DataGridViewTextBoxColumn m_RoomColumn;
        private DataGridViewTextBoxColumn m_HeatFlowColumn;
        private Infragistics.Win.Misc.UltraGroupBox m_GroupBox;
        private L2DView m_MeltaBexCtrl;
        private Infragistics.Win.Misc.UltraLabel m_CalculateInformationLabel;


        #endregion
    }
}
