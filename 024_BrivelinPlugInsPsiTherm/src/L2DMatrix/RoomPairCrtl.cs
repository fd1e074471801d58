/*
 * Edits which rooms of a thermal detail are paired with each other, as a square grid of check
 * boxes beside a 2D view that colours the chosen room and its partners. The room list comes from
 * the detail's boundary elements and is kept in step with the room matrix stored on the detail's
 * properties. The grid is built from that matrix, read back into a new matrix by
 * GetRoomMatrixFromDialogData, and can be cleared or filled by the two buttons. paddingList is the
 * shared state: its order fixes both the grid rows and the checkbox columns. Emptying paddingList
 * is how callers force VisuConfigChanged to rebuild.
 */
namespace Brivelin.PlugIns.PsiTherm.L2DMatrix
{
    using Brivelin.CyCore;
    using Brivelin.CyCore.Collections;
    using Brivelin.CyCore.Text;
    using Brivelin.PrilaZo.Collections;
    using Brivelin.PlugIns.PsiTherm;
    using Brivelin.PlugIns.PsiTherm.Elements;
    using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
    using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
    using Brivelin.PlugIns.PsiTherm.Views.Drawing.Legend;
    using ResourceHelper = Brivelin.PlugIns.PsiTherm.ResourceHelper;
    using Brivelin.PrilaZo;
    using Infragistics.Win.Misc;
    using Infragistics.Win.UltraWinEditors;
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    public class RoomPairCrtl : UserControl
    {
        /// <summary>
        /// Re-entry guard for UpdateDialogData; it is set only while that method runs.
        /// </summary>
        private bool isUpdatingDialog;
        /// <summary>
        /// Rooms in grid order: entry i is row i and checkbox column i + 1. A rebuild happens only
        /// while this holds zero or one entry.
        /// </summary>
        private BaseList<Legend_PsiRoomData> paddingList = new BaseList<Legend_PsiRoomData>();
        /// <summary>
        /// Row of the room now highlighted, or -1 before any room has been picked.
        /// </summary>
        private int selectedRowIndex = -1;
        private IContainer components;
        private SplitContainer splitContainer;
        private DataGridViewTextBoxColumn roomColumn;
        private DataGridViewCheckBoxColumn roomPairColumn;
        private UltraGroupBox infoGroupBox;
        private UltraTextEditor infoTextEditor;
        private UltraGroupBox roomPairGroupBox;
        private DataGridView roomPairGrid;
        private UltraGroupBox visuGroupBox;
        private L2DView visuControl;
        private UltraButton clearButton;
        private UltraButton setAllPairsButton;

        public RoomPairCrtl()
        {
            // The view's NewView event rebuilds the grid, and PMEventHandler sets what the view
            // draws.
            this.InitializeComponent();
            this.visuControl.NewView += new L2DView.NewViewHandler(this.VisuConfigChanged);
            this.visuControl.PMEventHandler += new L2DView.PMEvent(this.ApplyVisibility);
        }

        protected override void InitLayout()
        {
            // Emptying the list makes the next VisuConfigChanged rebuild the grid from scratch.
            this.paddingList.Clear();
            // The info text is three resource strings joined by a separator string taken from
            // EncodedStrings.
            this.infoTextEditor.Text = ResourceHelper.GetString(EncodedStrings.Get(20628));
            this.infoTextEditor.Text = this.infoTextEditor.Text + EncodedStrings.Get(33175);
            this.infoTextEditor.Text = this.infoTextEditor.Text + ResourceHelper.GetString(EncodedStrings.Get(20681));
            this.infoTextEditor.Text = this.infoTextEditor.Text + EncodedStrings.Get(33175);
            this.infoTextEditor.Text = this.infoTextEditor.Text + ResourceHelper.GetString(EncodedStrings.Get(20734));
            base.InitLayout();
            // Temporary colours left on the section elements from an earlier highlight are cleared
            // here.
            PsiDetailView currentAECData = PsiDetailView.FromControl(this);
            if (currentAECData != null)
            {
                foreach (UValueSectionElement element in currentAECData.UValueSectionElementList)
                {
                    element.TempColor = Color.Empty;
                }
            }
        }

        /// <summary>
        /// The argument is not used; the view is looked up again with PsiDetailView.FromControl.
        /// With two or more rooms already listed the call does nothing, so a rebuild needs
        /// paddingList cleared first.
        /// </summary>
        private void VisuConfigChanged(PsiDetailView AECData)
        {
            if ((this.paddingList == null) || (this.paddingList.Count <= 1))
            {
                PsiDetailView associatedAECData = PsiDetailView.FromControl(this);
                // Returns the rooms found among the boundary elements, already ordered.
                this.paddingList = Legend_PsiRoomData.Get_Room_Ordered(associatedAECData.BoundaryElementList);
                L2DRoomMatrix roomMatrix = associatedAECData.PsiDetailElement.PsiProps.RoomMatrix;
                // The stored matrix is kept only if it lists the same room ids at the same
                // positions. For example, rooms 5,7,9 against a stored list 5,9,7 fail at index 1.
                bool flag = roomMatrix.RoomList.Count == this.paddingList.Count;
                if (flag)
                {
                    for (int i = 0;
                         (i < roomMatrix.RoomList.Count) & flag;
                         i++)
                    {
                        if (this.paddingList[i].RoomIdx != roomMatrix.RoomList[i].RoomID)
                        {
                            flag = false;
                        }
                    }
                }
                if (!flag)
                {
                    // On a mismatch the stored matrix is rebuilt with ids only, so every earlier
                    // pairing is dropped and the neighbour lists are empty.
                    roomMatrix.RoomList.Clear();
                    foreach (Legend_PsiRoomData data in this.paddingList)
                    {
                        Legend_PsiRoomData PaddingData = data;
                        L2DRoomData item = new L2DRoomData
                        {
                            RoomID = PaddingData.RoomIdx
                        };
                        roomMatrix.RoomList.Add(item);
                    }
                }
                // Clearing the columns also drops the designer's placeholder checkbox column; only
                // the room label column is added back.
                this.roomPairGrid.Columns.Clear();
                this.roomPairGrid.Columns.Add(this.roomColumn);
                foreach (Legend_PsiRoomData data2 in this.paddingList)
                {
                    Legend_PsiRoomData PaddingData2 = data2;
                    // Each room gets one checkbox column. Its header is the room id and its name
                    // is a fixed prefix followed by that id.
                    DataGridViewCheckBoxColumn column = new DataGridViewCheckBoxColumn
                    {
                        FillWeight = 25f
                    };
                    DataGridViewCheckBoxColumn column2 = column;
                    int num = PaddingData2.RoomIdx;
                    column2.HeaderText = num.ToString();
                    DataGridViewCheckBoxColumn column3 = column;
                    string str = EncodedStrings.Get(33759);
                    num = PaddingData2.RoomIdx;
                    column3.Name = str + num.ToString();
                    column.Width = 25;
                    this.roomPairGrid.Columns.Add(column);
                }
                // Each row is tagged with its room. Column 0 shows the room id, and column 1 + j
                // stands for paddingList[j].
                this.roomPairGrid.Rows.Clear();
                foreach (Legend_PsiRoomData data3 in this.paddingList)
                {
                    Legend_PsiRoomData AreaPaddingData3 = data3;
                    int num2 = this.roomPairGrid.Rows.Add();
                    DataGridViewRow row = this.roomPairGrid.Rows[num2];
                    row.Tag = AreaPaddingData3;
                    DataGridViewCell cell = row.Cells[0];
                    int num3 = AreaPaddingData3.RoomIdx;
                    cell.Value = num3.ToString();
                    for (int j = 0; j < this.paddingList.Count; j++)
                    {
                        // The diagonal cell (a room paired with itself) is swapped for a read-only
                        // text cell. Code that expects a check box there gets null from the
                        // as-cast.
                        if (j == num2)
                        {
                            DataGridViewTextBoxCell cell2 = new DataGridViewTextBoxCell
                            {
                                Value = EncodedStrings.Get(12672)
                            };
                            SetCell(row, 1 + j, cell2);
                            row.Cells[1 + j].ReadOnly = true;
                        }
                        else
                        {
                            // The cell tag names the partner room; HighlightRoom and
                            // GetRoomMatrixFromDialogData read the pair from it.
                            row.Cells[1 + j].Tag = this.paddingList[j];
                            L2DRoomData lrd = roomMatrix.RoomList[num2];
                            // A room's neighbour list can be shorter than the room count, for
                            // example just after the rebuild above, so the index is checked first.
                            // An entry of 0 or less reads as unpaired.
                            if ((j < lrd.NeigIdList.Count) && (lrd.NeigIdList[j] > 0))
                            {
                                this.setRoomPairCheckBoxValue(num2, j + 1);
                            }
                        }
                    }
                }
                // Rows past the room count hold no room. The grid's new-row line is one of these,
                // since AllowUserToAddRows is left at its default. Their checkbox cells become
                // read-only text cells.
                for (int i = this.paddingList.Count; i < this.roomPairGrid.Rows.Count; i++)
                {
                    DataGridViewRow row2 = this.roomPairGrid.Rows[i];
                    for (int k = 0; k < row2.Cells.Count; k++)
                    {
                        if (k == 0)
                        {
                            row2.Cells[0].ReadOnly = false;
                        }
                        else
                        {
                            DataGridViewTextBoxCell cell3 = new DataGridViewTextBoxCell
                            {
                                Value = EncodedStrings.Get(12672)
                            };
                            SetCell(row2, k, cell3);
                            row2.Cells[k].ReadOnly = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Puts the cell in place of the row's cell at index. Mono's cell collection inserts on
        /// the indexer's set (the row gains a cell and the old one moves right); the moved cell is
        /// taken out again, so the row keeps one cell a column as under .NET.
        /// </summary>
        private static void SetCell(DataGridViewRow row, int index, DataGridViewCell cell)
        {
            // The count taken before the assignment shows whether the indexer inserted a cell
            // instead of replacing one.
            int count = row.Cells.Count;
            row.Cells[index] = cell;
            if (row.Cells.Count > count)
            {
                row.Cells.RemoveAt(index + 1);
            }
        }

        /// <summary>
        /// Adds every boundary element of the room with this id to the 2D view. An unknown id makes
        /// the lookup return null, and the loop's exception is logged.
        /// </summary>
        private void ShowPadding(int paddingId)
        {
            try
            {
                foreach (BoundaryElement element in this.GetPaddingDataByIndex(paddingId).TempElementCollAtRoomsList)
                {
                    this.visuControl.View2DInserted(element);
                }
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Removes the room's boundary elements from the 2D view, with the same lookup and logging
        /// as ShowPadding.
        /// </summary>
        private void HidePadding(int paddingId)
        {
            try
            {
                foreach (BoundaryElement element in this.GetPaddingDataByIndex(paddingId).TempElementCollAtRoomsList)
                {
                    this.visuControl.View2DRemoved(element);
                }
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Makes the same insert calls as ShowPadding for the room's elements.
        /// </summary>
        private void BringPaddingToFront(int paddingId)
        {
            try
            {
                foreach (BoundaryElement element in this.GetPaddingDataByIndex(paddingId).TempElementCollAtRoomsList)
                {
                    this.visuControl.View2DInserted(element);
                }
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Reports each of the room's elements to the view as modified.
        /// </summary>
        private void ClearPaddingTempLook(int paddingId)
        {
            try
            {
                foreach (BoundaryElement element in this.GetPaddingDataByIndex(paddingId).TempElementCollAtRoomsList)
                {
                    this.visuControl.Modified(element);
                }
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Stores a temporary colour on each of the room's elements; Color.Empty removes it.
        /// </summary>
        private void SetPaddingTempColor(int paddingId, Color color)
        {
            try
            {
                foreach (BoundaryElement element in this.GetPaddingDataByIndex(paddingId).TempElementCollAtRoomsList)
                {
                    element.TempColor = color;
                }
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// A negative index resets the view. Any other index colours that row's room red and its
        /// checked partners gray, and records the row as selected.
        /// </summary>
        private void HighlightRoom(int rowIndex)
        {
            try
            {
                if (rowIndex < 0)
                {
                    // For each room the elements are inserted, reported as modified and then
                    // removed, leaving them out of the view with no temporary colour.
                    foreach (Legend_PsiRoomData data in this.paddingList)
                    {
                        this.ShowPadding(data.RoomIdx);
                        this.ClearPaddingTempLook(data.RoomIdx);
                        this.HidePadding(data.RoomIdx);
                        this.SetPaddingTempColor(data.RoomIdx, Color.Empty);
                    }
                    PsiDetailView currentAECData = PsiDetailView.FromControl(this);
                    if (currentAECData != null)
                    {
                        // The section elements are reported as modified as well, so their drawing
                        // is refreshed after the reset.
                        foreach (UValueSectionElement element in currentAECData.UValueSectionElementList)
                        {
                            this.visuControl.Modified(element);
                        }
                    }
                }
                else
                {
                    this.selectedRowIndex = rowIndex;
                    Legend_PsiRoomData tag = null;
                    if ((rowIndex >= 0) && (rowIndex <= this.roomPairGrid.Rows.Count))
                    {
                        tag = this.roomPairGrid.Rows[rowIndex].Tag as Legend_PsiRoomData;
                        if (tag != null)
                        {
                            // The colour is set before the elements are inserted, so they enter
                            // the view already red.
                            this.SetPaddingTempColor(tag.RoomIdx, Color.Red);
                            this.ShowPadding(tag.RoomIdx);
                        }
                    }
                    if ((rowIndex >= 0) && (rowIndex <= this.roomPairGrid.Rows.Count))
                    {
                        // Partners are collected from the checked cells' tags. Duplicates and the
                        // selected room itself are skipped, so each partner is coloured once.
                        BaseList<Legend_PsiRoomData> list = new BaseList<Legend_PsiRoomData>();
                        DataGridViewRow row = this.roomPairGrid.Rows[rowIndex];
                        for (int i = 1;
                             i < row.Cells.Count;
                             i++)
                        {
                            DataGridViewCheckBoxCell cell = row.Cells[i] as DataGridViewCheckBoxCell;
                            if (this.isCheckBoxCellChecked(cell))
                            {
                                Legend_PsiRoomData PaddingData = cell.Tag as Legend_PsiRoomData;
                                if (((PaddingData != null) && !list.Contains(PaddingData)) && !PaddingData.Equals(tag))
                                {
                                    list.Add(PaddingData);
                                }
                            }
                        }
                        foreach (Legend_PsiRoomData data3 in list)
                        {
                            this.SetPaddingTempColor(data3.RoomIdx, Color.Gray);
                            this.ShowPadding(data3.RoomIdx);
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Checks the box at the given row and grid column (room index plus one). It sets the
        /// stored value and the editing value, because isCheckBoxCellChecked reads only the editing
        /// value. Non-checkbox cells are skipped.
        /// </summary>
        private void setRoomPairCheckBoxValue(int rowIndex, int columnIndex)
        {
            try
            {
                DataGridViewCheckBoxCell cell = this.roomPairGrid.Rows[rowIndex].Cells[columnIndex] as DataGridViewCheckBoxCell;
                if (cell != null)
                {
                    bool flag = true;
                    cell.Value = flag;
                    cell.EditingCellValueChanged = true;
                    cell.EditingCellFormattedValue = true;
                }
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Returns false when the cell is not a check box, and also when an index is out of range
        /// (after logging).
        /// </summary>
        private bool getRoomPairCheckBoxValue(int rowIndex, int columnIndex)
        {
            try
            {
                return this.isCheckBoxCellChecked(this.roomPairGrid.Rows[rowIndex].Cells[columnIndex] as DataGridViewCheckBoxCell);
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
                return false;
            }
        }

        /// <summary>
        /// Reads the editing formatted value instead of Value, so a box toggled in the open edit
        /// counts at once. A null cell reads as unchecked.
        /// </summary>
        private bool isCheckBoxCellChecked(DataGridViewCheckBoxCell cell)
        {
            return ((cell != null) && ((bool)cell.EditingCellFormattedValue));
        }

        /// <summary>
        /// Redraws the current highlight after outside changes. It does nothing while no row has
        /// been selected, and any exception is swallowed.
        /// </summary>
        internal void updateRoomPairData()
        {
            try
            {
                if (this.selectedRowIndex >= 0)
                {
                    this.HighlightRoom(-1);
                    this.HighlightRoom(this.selectedRowIndex);
                    this.roomPairGrid.Refresh();
                }
            }
            catch { }
        }

        /// <summary>
        /// Builds a new matrix from the grid. Each room gets one neighbour id and one heat flow of
        /// 0.0 per room, in paddingList order. For example, with rooms 5,7,9 and only room 9
        /// checked in room 5's row, room 5 gets neighbours [-1,-1,9]. The result is null if
        /// anything throws.
        /// </summary>
        public L2DRoomMatrix GetRoomMatrixFromDialogData()
        {
            try
            {
                L2DRoomMatrix matrix = new L2DRoomMatrix();
                int count = this.paddingList.Count;
                for (int i = 0;
                     i < count;
                     i++)
                {
                    L2DRoomData item = new L2DRoomData();
                    Legend_PsiRoomData tag = this.roomPairGrid.Rows[i].Tag as Legend_PsiRoomData;
                    if (tag != null)
                    {
                        item.RoomID = tag.RoomIdx;
                    }
                    for (int j = 0;
                         j < count;
                         j++)
                    {
                        // -1 marks no pairing; this is used for the diagonal and for every
                        // unchecked box.
                        int neigID = -1;
                        if (i != j)
                        {
                            DataGridViewCheckBoxCell cell = this.roomPairGrid.Rows[i].Cells[j + 1] as DataGridViewCheckBoxCell;
                            if (this.isCheckBoxCellChecked(cell))
                            {
                                Legend_PsiRoomData data2 = cell.Tag as Legend_PsiRoomData;
                                if (data2 != null)
                                {
                                    neigID = data2.RoomIdx;
                                }
                            }
                        }
                        item.NeigIdList.Add(neigID);
                        double num4 = 0.0;
                        item.HeatFlowList.Add(num4);
                    }
                    matrix.RoomList.Add(item);
                }
                return matrix;
            }
            catch
            {
                return null;
            }
        }

        /// <summary>
        /// Only a false argument rebuilds the grid; true returns after setting and clearing the
        /// guard. The guard keeps a nested call from starting a second rebuild while the first
        /// runs.
        /// </summary>
        public void UpdateDialogData(bool updateDialogData)
        {
            try
            {
                if (this.isUpdatingDialog)
                {
                    return;
                }
                PsiDetailView currentAECData = PsiDetailView.FromControl(this);
                if (currentAECData != null)
                {
                    this.isUpdatingDialog = true;
                    if (!updateDialogData)
                    {
                        this.VisuConfigChanged(currentAECData);
                    }
                    this.isUpdatingDialog = false;
                }
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
                // The guard is reset here too, so one failure does not block every later call.
                this.isUpdatingDialog = false;
            }
        }

        /// <summary>
        /// Runs when the view asks for its display setup. The view shows only superelements, cross
        /// sections, U-value sections, boundary elements and texts, drawn filled and schematic at a
        /// transparency factor of 0.7. The room highlight is then reset.
        /// </summary>
        private void ApplyVisibility(Visibility visibility, PsiDetailProperties properties)
        {
            if (visibility != null)
            {
                visibility.SetNoTypesVisible();
                visibility.SetBaseObjectTypeVisible(typeof(SuperElementPoly));
                visibility.SetBaseObjectTypeVisible(typeof(SuperElementRect));
                visibility.SetBaseObjectTypeVisible(typeof(SuperCrossSecElement));
                visibility.SetBaseObjectTypeVisible(typeof(UValueSectionElement));
                visibility.SetBaseObjectTypeVisible(typeof(BoundaryElement));
                visibility.SetBaseObjectTypeVisible(typeof(BText));
            }
            if (properties != null)
            {
                properties.DrawFillTransparentFactor = 0.7;
                properties.DrawSchematicRepresentation = true;
                properties.DrawFillElements = true;
            }
            this.HighlightRoom(-1);
            this.roomPairGrid.Refresh();
        }

        /// <summary>
        /// Linear search by room id; returns null when no room has that id.
        /// </summary>
        private Legend_PsiRoomData GetPaddingDataByIndex(int PaddingIndex)
        {
            foreach (Legend_PsiRoomData data in this.paddingList)
            {
                if (data.RoomIdx == PaddingIndex)
                {
                    return data;
                }
            }
            return null;
        }

        /// <summary>
        /// Only a click into the room label column changes the highlight, and only for a row that
        /// carries a room and is not already selected. The placeholder row has no tag and is
        /// ignored.
        /// </summary>
        private void RoomPairGrid_CellEnter(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                if (e.ColumnIndex == 0)
                {
                    if ((e.RowIndex < this.roomPairGrid.Rows.Count) && ((this.roomPairGrid.Rows[e.RowIndex].Tag is Legend_PsiRoomData) && (e.RowIndex != this.selectedRowIndex)))
                    {
                        this.HighlightRoom(-1);
                        this.HighlightRoom(e.RowIndex);
                        this.visuControl.Refresh();
                    }
                }
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }
        }

        private void RoomPairGrid_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
        }

        /// <summary>
        /// A checkbox click re-highlights the clicked row and mirrors the box onto the transposed
        /// cell, so both rooms of a pair agree. Any exception is swallowed.
        /// </summary>
        private void RoomPairGrid_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            bool roomPairCheckBoxValue = this.getRoomPairCheckBoxValue(e.RowIndex, e.ColumnIndex);
            try
            {
                if (e.ColumnIndex > 0)
                {
                    this.HighlightRoom(-1);
                    this.HighlightRoom(e.RowIndex);
                    this.visuControl.Refresh();
                    // Column c stands for room c - 1, so a click on row r and column c is mirrored
                    // to row c - 1 and column r + 1. For example, row 0 and column 3 map to row 2
                    // and column 1.
                    int num = e.ColumnIndex - 1;
                    if (e.RowIndex != num)
                    {
                        bool flag2 = this.getRoomPairCheckBoxValue(e.RowIndex, e.ColumnIndex);
                        bool flag3 = this.getRoomPairCheckBoxValue(e.ColumnIndex - 1, e.RowIndex + 1);
                        if (flag2 != flag3)
                        {
                            DataGridViewCell cell = this.roomPairGrid.Rows[e.RowIndex].Cells[e.ColumnIndex];
                            DataGridViewCheckBoxCell cell2 = this.roomPairGrid.Rows[e.ColumnIndex - 1].Cells[e.RowIndex + 1] as DataGridViewCheckBoxCell;
                            // Both the stored value and the editing value are written, to match
                            // what isCheckBoxCellChecked reads.
                            cell2.Value = flag2;
                            cell2.EditingCellFormattedValue = flag2;
                            this.roomPairGrid.Refresh();
                        }
                    }
                }
            }
            catch { }
        }

        /// <summary>
        /// Wired to the grid in InitializeComponent but does nothing; the same holds for the empty
        /// handlers below.
        /// </summary>
        private void RoomPairGrid_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
        }

        private void RoomPairGrid_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
        }

        private void RoomPairCrtl_Enter(object sender, EventArgs e)
        {
        }

        private void RoomPairCrtl_SizeChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Runs on every layout pass. When the stored matrix holds no pairs, the room list is
        /// emptied so the next rebuild starts over, and the section colours are reset.
        /// </summary>
        private void RoomPairCrtl_Layout(object sender, LayoutEventArgs e)
        {
            PsiDetailView currentAECData = PsiDetailView.FromControl(this);
            if (currentAECData != null)
            {
                if (currentAECData.PsiDetailElement.PsiProps.RoomMatrix.IsEmptyRoomPairs)
                {
                    this.paddingList.Clear();
                    foreach (UValueSectionElement element in currentAECData.UValueSectionElementList)
                    {
                        element.TempColor = Color.Empty;
                    }
                }
            }
        }

        private void RoomPairCrtl_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Clears the pairs in the stored matrix and rebuilds the grid. The room list is emptied
        /// first because VisuConfigChanged skips the rebuild otherwise.
        /// </summary>
        private void ClearButton_Click(object sender, EventArgs e)
        {
            PsiDetailView currentAECData = PsiDetailView.FromControl(this);
            if (currentAECData != null)
            {
                this.paddingList.Clear();
                currentAECData.PsiDetailElement.PsiProps.RoomMatrix.ClearRoomPairs();
                this.VisuConfigChanged(currentAECData);
            }
        }

        /// <summary>
        /// Pairs every room with every other room in the stored matrix and rebuilds the grid. This
        /// relies on the matrix already listing at least as many rooms as paddingList; otherwise
        /// the exception is logged.
        /// </summary>
        private void SetAllPairsButton_Click(object sender, EventArgs e)
        {
            try
            {
                PsiDetailView currentAECData = PsiDetailView.FromControl(this);
                if (currentAECData != null)
                {
                    L2DRoomMatrix roomMatrix = currentAECData.PsiDetailElement.PsiProps.RoomMatrix;
                    for (int i = 0;
                         i < this.paddingList.Count;
                         i++)
                    {
                        // The heat flow list is cleared and not refilled here.
                        roomMatrix.RoomList[i].NeigIdList.Clear();
                        roomMatrix.RoomList[i].HeatFlowList.Clear();
                        roomMatrix.RoomList[i].RoomID = this.paddingList[i].RoomIdx;
                        for (int j = 0;
                             j < this.paddingList.Count;
                             j++)
                        {
                            if (i != j)
                            {
                                // Neighbour entry j is room j's id and the diagonal is -1. For
                                // example, with rooms 5,7,9, room 7 gets [5,-1,9].
                                roomMatrix.RoomList[i].NeigIdList.Add(roomMatrix.RoomList[j].RoomID);
                            }
                            else
                            {
                                int num2 = -1;
                                roomMatrix.RoomList[i].NeigIdList.Add(num2);
                            }
                        }
                    }
                    // Emptying the list forces the rebuild, so the grid shows the new pairs.
                    this.paddingList.Clear();
                    this.VisuConfigChanged(currentAECData);
                }
            }
            catch (Exception exception)
            {
                Logging.Log(this, exception.StackTrace, LoggingType.Error);
            }
        }

        /// <summary>
        /// Disposes the designer's component container with the control.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the split layout: info text and pair grid on the left, 2D view on the right. It
        /// also wires the button, grid and control events; the second grid column is a placeholder
        /// that VisuConfigChanged replaces.
        /// </summary>
        private void InitializeComponent()
        {
            this.splitContainer = new SplitContainer();
            this.infoGroupBox = new UltraGroupBox();
            this.infoTextEditor = new UltraTextEditor();
            this.roomPairGroupBox = new UltraGroupBox();
            this.clearButton = new UltraButton();
            this.roomPairGrid = new DataGridView();
            this.roomColumn = new DataGridViewTextBoxColumn();
            this.roomPairColumn = new DataGridViewCheckBoxColumn();
            this.visuGroupBox = new UltraGroupBox();
            this.visuControl = new L2DView();
            this.setAllPairsButton = new UltraButton();
            this.splitContainer.Panel1.SuspendLayout();
            this.splitContainer.Panel2.SuspendLayout();
            this.splitContainer.SuspendLayout();
            ((ISupportInitialize)this.infoGroupBox).BeginInit();
            this.infoGroupBox.SuspendLayout();
            ((ISupportInitialize)this.infoTextEditor).BeginInit();
            ((ISupportInitialize)this.roomPairGroupBox).BeginInit();
            this.roomPairGroupBox.SuspendLayout();
            ((ISupportInitialize)this.roomPairGrid).BeginInit();
            ((ISupportInitialize)this.visuGroupBox).BeginInit();
            this.visuGroupBox.SuspendLayout();
            base.SuspendLayout();
            this.splitContainer.Dock = DockStyle.Fill;
            this.splitContainer.FixedPanel = FixedPanel.Panel1;
            this.splitContainer.Location = new Point(0, 0);
            this.splitContainer.Name = EncodedStrings.Get(33650);
            this.splitContainer.Panel1.Controls.Add(this.infoGroupBox);
            this.splitContainer.Panel1.Controls.Add(this.roomPairGroupBox);
            this.splitContainer.Panel2.Controls.Add(this.visuGroupBox);
            this.splitContainer.Size = new Size(0x2ec, 0x1dc);
            this.splitContainer.SplitterDistance = 350;
            this.splitContainer.TabIndex = 4;
            this.splitContainer.TabStop = false;
            this.infoGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.infoGroupBox.Controls.Add(this.infoTextEditor);
            this.infoGroupBox.Location = new Point(3, 3);
            this.infoGroupBox.Name = EncodedStrings.Get(33681);
            this.infoGroupBox.Size = new Size(0x15c, 0x9d);
            this.infoGroupBox.TabIndex = 3;
            this.infoGroupBox.Text = EncodedStrings.Get(33696);
            this.infoTextEditor.Dock = DockStyle.Fill;
            this.infoTextEditor.Location = new Point(3, 0x10);
            this.infoTextEditor.Multiline = true;
            this.infoTextEditor.Name = EncodedStrings.Get(33711);
            this.infoTextEditor.ReadOnly = true;
            this.infoTextEditor.Size = new Size(0x156, 0x8a);
            this.infoTextEditor.TabIndex = 0;
            this.roomPairGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.roomPairGroupBox.Controls.Add(this.setAllPairsButton);
            this.roomPairGroupBox.Controls.Add(this.clearButton);
            this.roomPairGroupBox.Controls.Add(this.roomPairGrid);
            this.roomPairGroupBox.Location = new Point(0, 0xa6);
            this.roomPairGroupBox.Name = EncodedStrings.Get(33413);
            this.roomPairGroupBox.Size = new Size(350, 310);
            this.roomPairGroupBox.TabIndex = 2;
            this.roomPairGroupBox.Text = EncodedStrings.Get(36828);
            this.clearButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.clearButton.Location = new Point(3, 0x116);
            this.clearButton.Name = EncodedStrings.Get(33473);
            this.clearButton.Size = new Size(0x87, 0x19);
            this.clearButton.TabIndex = 6;
            this.clearButton.Text = EncodedStrings.Get(33498);
            this.clearButton.Click += new EventHandler(this.ClearButton_Click);
            this.roomPairGrid.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.roomPairGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.roomPairGrid.Columns.AddRange(new DataGridViewColumn[] { this.roomColumn, this.roomPairColumn });
            this.roomPairGrid.Location = new Point(3, 0x10);
            this.roomPairGrid.Name = EncodedStrings.Get(33513);
            this.roomPairGrid.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None;
            this.roomPairGrid.RowHeadersVisible = false;
            this.roomPairGrid.Size = new Size(0x158, 0x100);
            this.roomPairGrid.TabIndex = 0;
            this.roomPairGrid.CellValueChanged += new DataGridViewCellEventHandler(this.RoomPairGrid_CellValueChanged);
            this.roomPairGrid.CellFormatting += new DataGridViewCellFormattingEventHandler(this.RoomPairGrid_CellFormatting);
            this.roomPairGrid.CellEndEdit += new DataGridViewCellEventHandler(this.RoomPairGrid_CellEndEdit);
            this.roomPairGrid.CellEnter += new DataGridViewCellEventHandler(this.RoomPairGrid_CellEnter);
            this.roomPairGrid.CellContentClick += new DataGridViewCellEventHandler(this.RoomPairGrid_CellContentClick);
            this.roomColumn.FillWeight = 50f;
            this.roomColumn.HeaderText = EncodedStrings.Get(33626);
            this.roomColumn.Name = EncodedStrings.Get(33567);
            this.roomColumn.ReadOnly = true;
            this.roomColumn.Width = 50;
            this.roomPairColumn.FillWeight = 25f;
            this.roomPairColumn.HeaderText = EncodedStrings.Get(33976);
            this.roomPairColumn.Name = EncodedStrings.Get(33979);
            this.roomPairColumn.Width = 0x19;
            this.visuGroupBox.Controls.Add(this.visuControl);
            this.visuGroupBox.Dock = DockStyle.Fill;
            this.visuGroupBox.Location = new Point(0, 0);
            this.visuGroupBox.Name = EncodedStrings.Get(33338);
            this.visuGroupBox.Size = new Size(0x18a, 0x1dc);
            this.visuGroupBox.TabIndex = 1;
            this.visuGroupBox.Text = EncodedStrings.Get(33359);
            this.visuControl.BackColor = Color.White;
            this.visuControl.Dock = DockStyle.Fill;
            this.visuControl.Location = new Point(3, 0x10);
            this.visuControl.Name = EncodedStrings.Get(33376);
            this.visuControl.Size = new Size(0x184, 0x1c9);
            this.visuControl.TabIndex = 0;
            this.setAllPairsButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.setAllPairsButton.Location = new Point(0xd3, 0x116);
            this.setAllPairsButton.Name = EncodedStrings.Get(36863);
            this.setAllPairsButton.Size = new Size(0x88, 0x19);
            this.setAllPairsButton.TabIndex = 6;
            this.setAllPairsButton.Text = EncodedStrings.Get(36888);
            this.setAllPairsButton.Click += new EventHandler(this.SetAllPairsButton_Click);
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.Controls.Add(this.splitContainer);
            base.Name = EncodedStrings.Get(36911);
            base.Size = new Size(0x2ec, 0x1dc);
            base.Load += new EventHandler(this.RoomPairCrtl_Load);
            base.Layout += new LayoutEventHandler(this.RoomPairCrtl_Layout);
            base.Enter += new EventHandler(this.RoomPairCrtl_Enter);
            base.SizeChanged += new EventHandler(this.RoomPairCrtl_SizeChanged);
            this.splitContainer.Panel1.ResumeLayout(false);
            this.splitContainer.Panel2.ResumeLayout(false);
            this.splitContainer.ResumeLayout(false);
            ((ISupportInitialize)this.infoGroupBox).EndInit();
            this.infoGroupBox.ResumeLayout(false);
            this.infoGroupBox.PerformLayout();
            ((ISupportInitialize)this.infoTextEditor).EndInit();
            ((ISupportInitialize)this.roomPairGroupBox).EndInit();
            this.roomPairGroupBox.ResumeLayout(false);
            ((ISupportInitialize)this.roomPairGrid).EndInit();
            ((ISupportInitialize)this.visuGroupBox).EndInit();
            this.visuGroupBox.ResumeLayout(false);
            base.ResumeLayout(false);
        }
    }
}
