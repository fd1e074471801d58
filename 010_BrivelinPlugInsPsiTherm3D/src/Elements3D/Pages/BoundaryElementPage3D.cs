/*
 * Shows and edits the boundary conditions of one 3D boundary element in a dialog page.
 * OnInitDialogPage loads symbol bitmaps that suit the element's boundary type and fills the table
 * combo box with the matching table groups, keeping m_TableGroupList in step with the combo items.
 * UpdateDialogData(false) rebuilds the three fixed grid rows (wall, floor, ceiling) from the
 * entries held in the properties, and it runs again after each edit. Choosing another table group
 * copies that group's three entries into the properties, the button column opens an editor for one
 * row's entry, and on OK the name text is written back.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm3D.Elements3D.Boundarys;
using Brivelin.PlugIns.PsiTherm3D.Forms;

using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;

namespace Brivelin.PlugIns.PsiTherm3D.Elements3D.Pages
{
    /// <summary>
    /// Boundary Element property page
    /// </summary>
    public class BoundaryElementPage3D : CyUserDialogPage
    {
        #region <<< members ... >>>

        private IContainer components;
        private ColorDialog m_colorDialog;
        private DataGridView grd_data;
        private UltraGroupBox grp_Boundary;
        private ComboBox cbo_InputTable;
        private UltraTextEditor txb_Name;
        private UltraLabel lbl_Name;
        private UltraLabel lbl_Title;
        private DataGridViewImageColumn col_Color;
        private DataGridViewTextBoxColumn col_Description;
        private DataGridViewButtonColumn col_Input;
        private DataGridViewTextBoxColumn col_PsiT;
        private DataGridViewTextBoxColumn col_PsiRs;
        private DataGridViewTextBoxColumn col_FT;
        private DataGridViewTextBoxColumn col_FRs;
        /// <summary>
        /// Symbol images for the first grid column; this page owns them, replaces them on each init
        /// and releases them through DisposeSymbolBitmaps.
        /// </summary>
        private Bitmap _BitmapWall = null;
        private Bitmap _BitmapFloor = null;
        private Bitmap _BitmapCeiling = null;
        /// <summary>
        /// Groups offered in cbo_InputTable, in the same order as the combo items, so a combo index
        /// also indexes this list, e.g. SelectedIndex 2 maps to m_TableGroupList[2].
        /// </summary>
        private List<Boundary4108Group> m_TableGroupList = new List<Boundary4108Group>();

        /// <summary>
        /// Column positions in the order the columns are added in InitializeComponent; changing
        /// that order means changing these constants, and UpdateControlsLimit also addresses
        /// columns 0 to 2 by literal number.
        /// </summary>
        private const int _COLOR_COLUMN = 0;
        private const int _DESCRIPTION_COLUMN = 1;
        private const int _INPUTBUTTON_COLUMN = 2;
        private const int _PSI_T_COLUMN = 3;
        private const int _PSI_RS_COLUMN = 4;
        private const int _F_T_COLUMN = 5;
        private const int _F_RS_COLUMN = 6;

        #endregion

        #region <<< Events ... >>>


        /// <summary>
        /// Empty; InitializeComponent subscribes it to Load.
        /// </summary>
        private void BoundaryElementPage3D_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Initializes the next dialog page.
        /// </summary>
        protected override void OnInitDialogPage(object sender, CyInitDialogEventArgs e)
        {
            try
            {
                // Data is the object this page edits; any other type leaves the page as it is.
                BoundaryPropertries3D props = Data as BoundaryPropertries3D;
                if (props == null)
                    return;

                // Rows are cleared before the old bitmaps are disposed, so no image cell still
                // holds a disposed bitmap.
                grd_data.Rows.Clear();
                DisposeSymbolBitmaps();

                // The two inside types use the inner symbols; every other boundary type, not only
                // the outside ones, gets the Out symbols.
                if (props.BoundType == BoundaryType.inside ||
                    props.BoundType == BoundaryType.insideFree) // inside and insideFree
                {
                    _BitmapWall = new Bitmap(typeof(PsiTherm3D),
                        ResourceHelper.GetSymbolName("WallSymbol"));
                    _BitmapFloor = new Bitmap(typeof(PsiTherm3D),
                        ResourceHelper.GetSymbolName("FloorSymbol"));
                    _BitmapCeiling = new Bitmap(typeof(PsiTherm3D),
                        ResourceHelper.GetSymbolName("CeilingSymbol"));
                }
                else  // outside and outside free
                {
                    _BitmapWall = new Bitmap(typeof(PsiTherm3D),
                        ResourceHelper.GetSymbolName("WallSymbolOut"));
                    _BitmapFloor = new Bitmap(typeof(PsiTherm3D),
                        ResourceHelper.GetSymbolName("FloorSymbolOut"));
                    _BitmapCeiling = new Bitmap(typeof(PsiTherm3D),
                        ResourceHelper.GetSymbolName("CeilingSymbolOut"));
                }

                // The list and the combo items are cleared and refilled together so their indices
                // stay aligned.
                m_TableGroupList.Clear();

                // Groups erstellen
                cbo_InputTable.Items.Clear();
                foreach (Boundary4108Group xGroup in PsiTherm3D.BoundaryTypeTable4108.groupList)
                {
                    // Filters groups by the element's type: inside-like elements get inside and
                    // insideFree groups, outside-like ones get outside and outsideFree groups, and
                    // any other type gets interComp, cellar and attic groups.
                    switch (props.BoundType)
                    {
                        case BoundaryType.inside:
                        case BoundaryType.insideFree:   // inside and insideFree
                            if (xGroup.type == BoundaryType.inside ||
                                xGroup.type == BoundaryType.insideFree)
                            {
                                cbo_InputTable.Items.Add(xGroup.name);
                                m_TableGroupList.Add(xGroup);
                            }
                            break;

                        case BoundaryType.outside:
                        case BoundaryType.outsideFree:   // outside and outsideFree
                            if (xGroup.type == BoundaryType.outside ||
                                xGroup.type == BoundaryType.outsideFree)
                            {
                                cbo_InputTable.Items.Add(xGroup.name);
                                m_TableGroupList.Add(xGroup);
                            }
                            break;

                        default:
                            if (xGroup.type == BoundaryType.interComp ||
                                xGroup.type == BoundaryType.cellar ||
                                xGroup.type == BoundaryType.attic)
                            {
                                cbo_InputTable.Items.Add(xGroup.name);
                                m_TableGroupList.Add(xGroup);
                            }
                            break;
                    }
                }

                // Setting the stored index raises InputTable_SelectedIndexChanged, which finds it
                // equal to props.TableIndex and leaves the stored entries untouched; an index
                // beyond the filtered list throws and ends up in the catch below.
                cbo_InputTable.SelectedIndex = props.TableIndex;
                UpdateDialogData(false);
            }
            catch (Exception ex)
            {
                // Even after a failure the grid is rebuilt from whatever the properties hold, and
                // the base initialization still runs.
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
                UpdateDialogData(false);
            }

            base.OnInitDialogPage(sender, e);
        }


        /// <summary>
        /// Updates the next dialog page.
        /// </summary>
        protected override UpdateDialogDataResult UpdateDialogData(bool updateDialogData)
        {
            try
            {
                // Re-entry guard: a nested call while a transfer is running returns Unchanged.
                if (updatingDialogData)
                    return UpdateDialogDataResult.Unchanged;

                BoundaryPropertries3D props = Data as BoundaryPropertries3D;
                if (props == null)
                    return UpdateDialogDataResult.Error;

                UpdateDialogDataResult result = UpdateDialogDataResult.Unchanged;
                // false copies the properties into the grid and the name box; true copies only the
                // name box back into Name2, the one value this direction writes.
                if (!updateDialogData)
                {
                    // External -> UI
                    UpdateControlsLimit();
                    txb_Name.Text = props.Name2;

                    // Daten in UI uebernehmen
                    updatingDialogData = true;
                    result = UpdateDialogDataResult.Success;
                }
                else
                {
                    // UI -> External
                    props.Name2 = txb_Name.Text;

                    // External reports that the data object was changed from the UI.
                    result = UpdateDialogDataResult.External;
                }
                updatingDialogData = false;
                return result;
            }
            catch (Exception e)
            {
                // Failures are logged and reported as Unchanged, not as Error.
                Logging.Log(this, e.StackTrace, LoggingType.Error);
                return UpdateDialogDataResult.Unchanged;
            }
        }

        private void UpdateControlsLimit()
        {
            try
            {
                BoundaryPropertries3D props = Data as BoundaryPropertries3D;
                if (props == null)
                    return;

                // create the never changing rows
                // Clearing and re-adding the rows means every refresh, for example after an edit
                // or a table change, starts again from exactly three rows.
                grd_data.Rows.Clear();
                // Row 0 is the wall, row 1 the floor and row 2 the ceiling; the loop below,
                // grdData_CellClick and InputTable_SelectedIndexChanged all depend on that order.
                DataGridViewRow row_0 = grd_data.Rows[grd_data.Rows.Add()];
                DataGridViewRow row_1 = grd_data.Rows[grd_data.Rows.Add()];
                DataGridViewRow row_2 = grd_data.Rows[grd_data.Rows.Add()];
                grd_data.AllowUserToAddRows = false;

                for (int i = 0; i < 3; i++)
                {
                    DataGridViewImageCell xBitmap = grd_data.Rows[i].Cells[0] as
                        DataGridViewImageCell;
                    if (xBitmap != null)
                    {
                        if (i == 0)
                        {
                            xBitmap.Value = _BitmapWall;
                        }
                        if (i == 1)
                        {
                            xBitmap.Value = _BitmapFloor;
                        }
                        if (i == 2)
                        {
                            xBitmap.Value = _BitmapCeiling;
                        }
                    }


                    DataGridViewTextBoxCell xCell1 = grd_data.Rows[i].Cells[1] as
                        DataGridViewTextBoxCell;
                    if (xCell1 != null)
                    {
                        if (i == 0)
                        {
                            xCell1.Value = ResourceHelper.GetString("BC_WALL_SYMBOL_TEXT");
                        }
                        if (i == 1)
                        {
                            xCell1.Value = ResourceHelper.GetString("BC_FLOOR_SYMBOL_TEXT");
                        }
                        if (i == 2)
                        {
                            xCell1.Value =
                                ResourceHelper.GetString("BC_CEILING_SYMBOL_TEXT");
                        }
                    }

                    DataGridViewButtonCell xCellButton =
                        grd_data.Rows[i].Cells[2] as DataGridViewButtonCell;
                    if (xCellButton != null)
                    {
                        // Get Initial control values from Boundary Data
                        xCellButton.Value = ResourceHelper.GetString("BC_BUTTON_ID");
                    }

                    // create the changeable rows
                    Boundary4108Entry data = props.GetData(i);
                    int index;

                    // GetData(i) supplies the entry for row i; the four value columns sit at
                    // offsets 0 to 3 from _PSI_T_COLUMN (psiTemp, psiRs, fTemp, fRs), and all of
                    // them are tinted with the entry's color.
                    index = _PSI_T_COLUMN;
                    DataGridViewTextBoxCell xCell2 = grd_data.Rows[i].Cells[index] as
                        DataGridViewTextBoxCell;
                    if (xCell2 != null)
                    {
                        // Each value gets a fixed prefix character and is rounded to four decimals
                        // with the current culture's separator, e.g. 0.123456 is shown as 0.1235.
                        xCell2.Value = string.Format("\xB1 {0:f4}", data.psiTemp);
                        xCell2.Style.ForeColor = data.color;
                    }

                    xCell2 = grd_data.Rows[i].Cells[index + 1] as DataGridViewTextBoxCell;
                    if (xCell2 != null)
                    {
                        xCell2.Value = string.Format("\xB1 {0:f4}", data.psiRs);
                        xCell2.Style.ForeColor = data.color;
                    }

                    xCell2 = grd_data.Rows[i].Cells[index + 2] as DataGridViewTextBoxCell;
                    if (xCell2 != null)
                    {
                        xCell2.Value = string.Format("\xB1 {0:f4}", data.fTemp);
                        xCell2.Style.ForeColor = data.color;
                    }

                    xCell2 = grd_data.Rows[i].Cells[index + 3] as DataGridViewTextBoxCell;
                    if (xCell2 != null)
                    {
                        xCell2.Value = string.Format("\xB1 {0:f4}", data.fRs);
                        xCell2.Style.ForeColor = data.color;
                    }
                }
            }
            catch (Exception e)
            {
                Logging.Log(this, e.StackTrace, LoggingType.Error);
            }
        }

        private void grdData_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                // Only the button column opens the editor; clicks in other cells are ignored.
                if (e.ColumnIndex != _INPUTBUTTON_COLUMN)
                    return;


                // click had hit the button, prompt the data modification dialog.
                DataGridViewButtonCell cell =
                    grd_data.Rows[e.RowIndex].Cells[e.ColumnIndex] as DataGridViewButtonCell;
                if (cell == null)
                    return;

                // The clicked row index picks the entry, so 0 is the wall, 1 the floor and 2 the
                // ceiling; the editor also receives the type of the group selected in the combo.
                BoundaryPropertries3D props = Data as BoundaryPropertries3D;
                if (props == null)
                    return;
                // Get the data entry from Boundary Props
                Boundary4108Entry data = props.GetData(e.RowIndex);

                // open the data form
                BoundaryDataDialog BoundaryForm =
                    new BoundaryDataDialog(m_TableGroupList[cbo_InputTable.SelectedIndex].type,
                        data);
                // Values are copied into the entry only when the editor returns OK, and the grid
                // is then rebuilt so the new values and color show.
                if (BoundaryForm.ShowDialog() == DialogResult.OK)
                {
                    // copy the new data values
                    data.CopyValuesFrom(BoundaryForm.BoundData);

                    UpdateDialogData(false);
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        private void InputTable_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                BoundaryPropertries3D props = Data as BoundaryPropertries3D;
                if (props == null)
                    return;

                // Runs for a user selection and for the programmatic set in OnInitDialogPage; only
                // a real change of index overwrites the stored entries, so opening the page keeps
                // values that were edited earlier.
                if (cbo_InputTable.SelectedIndex != props.TableIndex)
                {
                    props.TableIndex = cbo_InputTable.SelectedIndex;


                    // Neue Werte fuer PSI und R-Wert holen
                    Boundary4108Group s = m_TableGroupList[props.TableIndex];
                    Boundary4108Entry horiData =
                        PsiTherm3D.BoundaryTypeTable4108.FindEntry(s.horiID);
                    Boundary4108Entry downData =
                        PsiTherm3D.BoundaryTypeTable4108.FindEntry(s.downID);
                    Boundary4108Entry upData =
                        PsiTherm3D.BoundaryTypeTable4108.FindEntry(s.upID);
                    Boundary4108Entry[] data = props.GetData();
                    data[0].CopyValuesFrom(horiData);
                    data[1].CopyValuesFrom(downData);
                    data[2].CopyValuesFrom(upData);

                    // Both names come from the new group, so after the refresh the name box shows
                    // that group's name2.
                    props.Name1 = s.name;
                    props.Name2 = s.name2;
                    UpdateDialogDataResult result = UpdateDialogData(false);
                }
            }
            catch (Exception ex)
            {
                Logging.Log(this, ex.StackTrace, LoggingType.Error);
            }
        }

        private void pbFloorByLoad_Click(object sender, EventArgs e)
        {
        }

        private void grdData_RowDividerHeightChanged(object sender,
            DataGridViewRowEventArgs e)
        {
        }

        /// <summary>
        /// Finishes the next dialog page.
        /// </summary>
        protected override void OnFinishedDialogPage(object sender, CyFinishDialogEventArgs e)
        {
            // Cancelling leaves the properties untouched; only OK writes the name back.
            if (e.Result == DialogResult.OK)
            {
                UpdateDialogDataResult result = UpdateDialogData(true);
            }

            base.OnFinishedDialogPage(sender, e);
        }


        #endregion

        #region <<< Overrides ... >>>

        /// <summary>
        ///Releases the unmanaged resources used by the <see cref="BoundaryElementPage3D"/> and its
        ///optionally releases the managed resources. 
        /// </summary>
        /// <param name="disposing">True to release both managed and unmanaged resources; false to
        /// release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            // Bitmaps are released only on explicit disposal, together with the designer
            // components.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
                DisposeSymbolBitmaps();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Each bitmap is disposed and its field set to null, so a later call, for example from
        /// Dispose after OnInitDialogPage, has nothing left to release.
        /// </summary>
        private void DisposeSymbolBitmaps()
        {
            if (_BitmapWall != null)
            {
                _BitmapWall.Dispose();
                _BitmapWall = null;
            }
            if (_BitmapFloor != null)
            {
                _BitmapFloor.Dispose();
                _BitmapFloor = null;
            }
            if (_BitmapCeiling != null)
            {
                _BitmapCeiling.Dispose();
                _BitmapCeiling = null;
            }
        }

        #endregion

        #region <<< Component Designer generated code ... >>>

        /// <summary>
        /// All columns are read-only, and clicks in the button column are handled by
        /// grdData_CellClick. The combo is a drop-down list, so only listed groups can be picked,
        /// and its SelectedIndexChanged drives InputTable_SelectedIndexChanged. A row height of 32
        /// leaves room for the zoomed symbols.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(BoundaryElementPage3D));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            m_colorDialog = new ColorDialog();
            grd_data = new DataGridView();
            col_Color = new DataGridViewImageColumn();
            col_Description = new DataGridViewTextBoxColumn();
            col_Input = new DataGridViewButtonColumn();
            col_PsiT = new DataGridViewTextBoxColumn();
            col_PsiRs = new DataGridViewTextBoxColumn();
            col_FT = new DataGridViewTextBoxColumn();
            col_FRs = new DataGridViewTextBoxColumn();
            grp_Boundary = new UltraGroupBox();
            cbo_InputTable = new ComboBox();
            txb_Name = new UltraTextEditor();
            lbl_Name = new UltraLabel();
            lbl_Title = new UltraLabel();
            ((ISupportInitialize)(grd_data)).BeginInit();
            ((ISupportInitialize)(grp_Boundary)).BeginInit();
            grp_Boundary.SuspendLayout();
            ((ISupportInitialize)(txb_Name)).BeginInit();
            ((ISupportInitialize)(this)).BeginInit();
            SuspendLayout();
            // 
            // grd_data
            // 
            grd_data.AllowUserToDeleteRows = false;
            grd_data.BorderStyle = BorderStyle.None;
            grd_data.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            grd_data.Columns.AddRange(new DataGridViewColumn[] {
                col_Color,
                col_Description,
                col_Input,
                col_PsiT,
                col_PsiRs,
                col_FT,
                col_FRs});
            resources.ApplyResources(grd_data, "grd_data");
            grd_data.Name = "grd_data";
            grd_data.ReadOnly = true;
            grd_data.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None;
            grd_data.RowHeadersVisible = false;
            grd_data.RowTemplate.Height = 32;
            grd_data.RowDividerHeightChanged += new DataGridViewRowEventHandler(grdData_RowDividerHeightChanged);
            grd_data.CellClick += new DataGridViewCellEventHandler(grdData_CellClick);
            // 
            // col_Color
            // 
            col_Color.FillWeight = 32F;
            col_Color.Frozen = true;
            resources.ApplyResources(col_Color, "col_Color");
            col_Color.ImageLayout = DataGridViewImageCellLayout.Zoom;
            col_Color.Name = "col_Color";
            col_Color.ReadOnly = true;
            col_Color.Resizable = DataGridViewTriState.True;
            // 
            // col_Description
            // 
            resources.ApplyResources(col_Description, "col_Description");
            col_Description.Name = "col_Description";
            col_Description.ReadOnly = true;
            // 
            // col_Input
            // 
            resources.ApplyResources(col_Input, "col_Input");
            col_Input.Name = "col_Input";
            col_Input.ReadOnly = true;
            col_Input.Text = "";
            // 
            // col_PsiT
            // 
            resources.ApplyResources(col_PsiT, "col_PsiT");
            col_PsiT.Name = "col_PsiT";
            col_PsiT.ReadOnly = true;
            // 
            // col_PsiRs
            // 
            resources.ApplyResources(col_PsiRs, "col_PsiRs");
            col_PsiRs.Name = "col_PsiRs";
            col_PsiRs.ReadOnly = true;
            // 
            // col_FT
            // 
            resources.ApplyResources(col_FT, "col_FT");
            col_FT.Name = "col_FT";
            col_FT.ReadOnly = true;
            // 
            // col_FRs
            // 
            resources.ApplyResources(col_FRs, "col_FRs");
            col_FRs.Name = "col_FRs";
            col_FRs.ReadOnly = true;
            // 
            // grp_Boundary
            // 
            grp_Boundary.Controls.Add(cbo_InputTable);
            grp_Boundary.Controls.Add(grd_data);
            grp_Boundary.Controls.Add(txb_Name);
            grp_Boundary.Controls.Add(lbl_Name);
            resources.ApplyResources(grp_Boundary, "grp_Boundary");
            grp_Boundary.Name = "grp_Boundary";
            // 
            // cbo_InputTable
            // 
            cbo_InputTable.DropDownStyle = ComboBoxStyle.DropDownList;
            cbo_InputTable.FormattingEnabled = true;
            resources.ApplyResources(cbo_InputTable, "cbo_InputTable");
            cbo_InputTable.Name = "cbo_InputTable";
            cbo_InputTable.SelectedIndexChanged += new EventHandler(InputTable_SelectedIndexChanged);
            // 
            // txb_Name
            // 
            resources.ApplyResources(txb_Name, "txb_Name");
            txb_Name.Name = "txb_Name";
            // 
            // lbl_Name
            // 
            resources.ApplyResources(appearance1, "appearance1");
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            appearance1.ForceApplyResources = "FontData|";
            lbl_Name.Appearance = appearance1;
            resources.ApplyResources(lbl_Name, "lbl_Name");
            lbl_Name.Name = "lbl_Name";
            // 
            // lbl_Title
            // 
            resources.ApplyResources(lbl_Title, "lbl_Title");
            lbl_Title.Name = "lbl_Title";
            lbl_Title.Click += new EventHandler(pbFloorByLoad_Click);
            // 
            // BoundaryElementPage3D
            // 
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(lbl_Title);
            Controls.Add(grp_Boundary);
            Name = "BoundaryElementPage3D";
            Load += new EventHandler(BoundaryElementPage3D_Load);
            ((ISupportInitialize)(grd_data)).EndInit();
            ((ISupportInitialize)(grp_Boundary)).EndInit();
            grp_Boundary.ResumeLayout(false);
            grp_Boundary.PerformLayout();
            ((ISupportInitialize)(txb_Name)).EndInit();
            ((ISupportInitialize)(this)).EndInit();
            ResumeLayout(false);
        }

        #endregion
    }
}
