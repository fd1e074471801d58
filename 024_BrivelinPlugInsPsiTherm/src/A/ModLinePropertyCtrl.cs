/*
 * Shows the detail's boundaries in a grid next to a drawing of the detail, and lets the user set
 * each boundary's room number. The grid is filled from the detail view that hosts this control,
 * and each row keeps its boundary in its Tag. Entering a row highlights that boundary in the
 * drawing, and leaving for a row without a boundary shows all of them again. Editing the room
 * column writes the number to the boundary. The reset button clears every room number and the room
 * matrix, then refills the grid. Both the grid and the highlighting read from the view stored by
 * the last fill.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.PlugIns.PsiTherm.L2DMatrix;

using A;
using ResourceHelper = Brivelin.PlugIns.PsiTherm.ResourceHelper;

namespace A
{

  internal class ModLinePropertyCtrl: UserControl
  {

    /// <summary>
    /// Guard that stops UpdateBoundaryGrid from running again while a fill is still in progress.
    /// </summary>
    private bool isUpdating;
    /// <summary>
    /// The boundary currently highlighted from the grid, or null while every boundary is shown;
    /// CellEnter compares against it to avoid needless redraws.
    /// </summary>
    private BaseObject selectedObject;
    /// <summary>
    /// Replaced on each FillBoundaryGrid call; HighlightOnly and ShowAllBoundaries read its
    /// boundary list, so a fill must come before them.
    /// </summary>
    private PsiDetailView documentView;
    private IContainer components;
    private L2DView elementView;
    private Infragistics.Win.Misc.UltraGroupBox viewGroupBox;
    private Infragistics.Win.Misc.UltraGroupBox boundaryGroupBox;
    private DataGridView boundaryGrid;
    private SplitContainer splitContainer;
    private DataGridViewTextBoxColumn letteringColumn;
    private DataGridViewTextBoxColumn temperatureColumn;
    private DataGridViewTextBoxColumn roomColumn;
    private Infragistics.Win.Misc.UltraGroupBox infoGroupBox;
    private Infragistics.Win.UltraWinEditors.UltraTextEditor infoTextEditor;
    private Infragistics.Win.Misc.UltraButton resetRoomsButton;

    public ModLinePropertyCtrl()
    {
      InitializeComponent();
      // Subscribed after InitializeComponent, because elementView exists only from then on.
      elementView.PMEventHandler += new L2DView.PMEvent(OnSetVisibility);
    }

    /// <summary>
    /// Limits the drawing to super elements, boundaries, U-value sections and text, and draws fills
    /// partly transparent in schematic form.
    /// </summary>
    private void OnSetVisibility(Visibility visibility, PsiDetailProperties detailProperties)
    {
      if (visibility != null)
      {
        // Clearing every type first turns the calls below into a whitelist of exactly six drawable
        // types.
        visibility.SetNoTypesVisible();
        visibility.SetBaseObjectTypeVisible(typeof (SuperElementPoly));
        visibility.SetBaseObjectTypeVisible(typeof (SuperElementRect));
        visibility.SetBaseObjectTypeVisible(typeof (SuperCrossSecElement));
        visibility.SetBaseObjectTypeVisible(typeof (BoundaryElement));
        visibility.SetBaseObjectTypeVisible(typeof (UValueSectionElement));
        visibility.SetBaseObjectTypeVisible(typeof (Brivelin.CyCore.Text.BText));
      }
      if (detailProperties == null)
        return;
      // The drawing settings apply only when properties are passed; the visibility part above
      // works without them.
      detailProperties.DrawFillTransparentFactor = 0.7;
      detailProperties.DrawSchematicRepresentation = true;
      detailProperties.DrawFillElements = true;
    }

    protected override void InitLayout()
    {
      // Builds the info text from three resource strings with the same separator text between
      // them, then lets the base class lay out the control.
      infoTextEditor.Text = ResourceHelper.GetString(TF.L(20469));
      infoTextEditor.Text += TF.L(33175);
      infoTextEditor.Text += ResourceHelper.GetString(TF.L(20522));
      infoTextEditor.Text += TF.L(33175);
      infoTextEditor.Text += ResourceHelper.GetString(TF.L(20575));
      base.InitLayout();
    }

    /// <summary>
    /// Each layout pass resets the temporary colour of every U-value section to Color.Empty.
    /// </summary>
    private void DV_Layout(object sender, LayoutEventArgs e)
    {
      // FromControl returns null when the control is not hosted in a detail view; there is then
      // nothing to reset.
      PsiDetailView a = PsiDetailView.FromControl(this);
      if (a == null)
        return;
      foreach (UValueSectionElement uValueSectionElement in a.UValueSectionElementList)
        uValueSectionElement.TempColor = Color.Empty;
    }

    private void DV_ParentChanged(object sender, EventArgs e)
    {
    }

    private void FillBoundaryGrid(PsiDetailView view)
    {
      // The view is looked up again here rather than taken from the argument, and that lookup is
      // what is stored for later highlighting.
      documentView = PsiDetailView.FromControl(this);
      if (documentView == null)
        return;
      // Clearing first keeps a refill from adding duplicate rows; each new row's Tag carries its
      // boundary for the cell handlers.
      boundaryGrid.Rows.Clear();
      foreach (BoundaryElement boundaryElement in documentView.BoundaryElementList)
      {
        int num1 = boundaryGrid.Rows.Add();
        DataGridViewRow index = boundaryGrid.Rows[num1];
        index.Tag = boundaryElement;
        string str1 = "";
        // Joins the lettering entries with a separator between them; an empty list gives an empty
        // cell.
        for (int index1 = 0; index1 < boundaryElement.LetteringList.Count; ++index1)
        {
          str1 += boundaryElement.LetteringList[index1];
          if (index1 < boundaryElement.LetteringList.Count - 1)
            str1 += TF.L(33178);
        }
        index.Cells[0].Value = str1;
        DataGridViewCell cell1 = index.Cells[1];
        // Math.Round rounds halves to the even number by default, so 20.5 shows as 20 and 21.5 as
        // 22.
        string str3 = String.Format(TF.L(33185), Math.Round(boundaryElement.BoundProps.Data.psiTemp));
        cell1.Value = str3;
        // Temperatures below 0.0001 are coloured blue and all others red, so 0 counts as blue
        // while 0.00011 counts as red.
        if (boundaryElement.BoundProps.Data.psiTemp < 0.0001)
          cell1.Style.ForeColor = Color.Blue;
        else
          cell1.Style.ForeColor = Color.Red;
        string str4 = TF.L(12672);
        // Only room numbers above zero are shown; zero or negative values, such as the -1 set by
        // the reset button, show the no-room text.
        if (boundaryElement.BoundProps.RoomNumber > 0)
          str4 = boundaryElement.BoundProps.RoomNumber.ToString();
        index.Cells[2].Value = str4;
      }
    }

    public void UpdateBoundaryGrid(bool suppressFill)
    {
      try
      {
        // The flag blocks re-entry while the grid is being filled; the catch also clears it so
        // that a failed fill does not block every later update.
        if (isUpdating)
          return;
        PsiDetailView a = PsiDetailView.FromControl(this);
        if (a == null)
          return;
        // The flag is set only once a view has been found; an early return leaves it false.
        isUpdating = true;
        // With suppressFill true, the call does nothing beyond the checks.
        if (!suppressFill)
          FillBoundaryGrid(a);
        isUpdating = false;
      }
      catch (Exception ex)
      {
        Logging.Log(this, ex.StackTrace, LoggingType.Error);
        isUpdating = false;
      }
    }

    private void boundaryGrid_CellEndEdit(object sender, DataGridViewCellEventArgs e)
    {
      // Only the room column (index 2) is editable; the lettering and temperature columns are
      // read-only, so edits there need no handling.
      if (e.ColumnIndex != 2)
        return;
      try
      {
        DataGridViewRow row = boundaryGrid.Rows[e.RowIndex];
        DataGridViewCell cell = row.Cells[e.ColumnIndex];
        try
        {
          // Convert.ToInt32 throws on text that is not a whole number; the catch below then shows
          // a message and puts the no-room text back into the cell instead of keeping the bad
          // entry.
          int int32 = Convert.ToInt32(cell.Value);
          BoundaryElement tag = row.Tag as BoundaryElement;
          // Any whole number is stored, including zero or negative ones, but the next fill shows
          // those as the no-room text.
          tag.BoundProps.RoomNumber = int32;
          // Selecting the edited boundary and refreshing redraws it with its new room right away.
          elementView.Selected((BaseObject) tag);
          elementView.Refresh();
        }
        catch (Exception ex)
        {
          Logging.Log(this, ex.StackTrace, LoggingType.Error);
          MessageBox.Show(TF.L(33204));
          cell.Value = TF.L(12672);
        }
      }
      catch
      {
      }
    }

    /// <summary>
    /// Runs T on every boundary except the selected one, then M on the selected one.
    /// </summary>
    private void HighlightOnly(BaseObject selected)
    {
      // Uses the view from the last fill, not a fresh lookup.
      foreach (object obj in documentView.BoundaryElementList)
      {
        BaseObject other = (BaseObject) obj;
        if (!other.Equals(selected))
          elementView.Deselected(other);
      }
      elementView.Selected(selected);
    }

    private void ShowAllBoundaries()
    {
      foreach (object obj in documentView.BoundaryElementList)
      {
        BaseObject boundary = (BaseObject) obj;
        elementView.Selected(boundary);
      }
    }

    private void boundaryGrid_CellEnter(object sender, DataGridViewCellEventArgs e)
    {
      // Only the three defined columns react to entering a cell.
      if (e.ColumnIndex >= 3)
        return;
      try
      {
        DataGridViewRow row = boundaryGrid.Rows[e.RowIndex];
        DataGridViewCell cell = row.Cells[2];
        BoundaryElement tag = row.Tag as BoundaryElement;
        if (tag != null)
        {
          // Entering another cell in the same row does nothing, so the drawing is not redrawn
          // while the selection stays the same.
          if (tag.Equals(selectedObject))
            return;
          // Stored before highlighting, so entering another cell of this row returns early.
          selectedObject = (BaseObject) tag;
          HighlightOnly((BaseObject) tag);
          elementView.Refresh();
        }
        else
        {
          // A row with no boundary in its tag, such as the new-row line, shows all boundaries
          // again, but only if one was highlighted before.
          if (selectedObject == null)
            return;
          ShowAllBoundaries();
          selectedObject = (BaseObject) null;
          elementView.Refresh();
        }
      }
      catch
      {
      }
    }

    private void resetRoomsButton_Click(object sender, EventArgs e)
    {
      // Every boundary is set to -1 first, so the rows show no room when the grid is refilled
      // below.
      PsiDetailView a = PsiDetailView.FromControl(this);
      if (a == null)
        return;
      foreach (BoundaryElement boundaryElement in a.BoundaryElementList)
        boundaryElement.BoundProps.RoomNumber = -1;
      ((List<L2DRoomData>) a.PsiDetailElement.PsiProps.RoomMatrix.RoomList).Clear();
      // The heat flows and room pairs are cleared right after the room list, and InitPsiValueList
      // runs last, once all three are empty.
      a.PsiDetailElement.PsiProps.RoomMatrix.ClearHeatFlows();
      a.PsiDetailElement.PsiProps.RoomMatrix.ClearRoomPairs();
      a.PsiDetailElement.PsiProps.RoomMatrix.InitPsiValueList();
      // Refilling shows the no-room text in every row; all boundaries are then highlighted again
      // in the drawing.
      FillBoundaryGrid(a);
      ShowAllBoundaries();
      elementView.Refresh();
    }

    protected override void Dispose(bool disposing)
    {
      // Disposes the component container only on an explicit dispose, and only when the designer
      // created one.
      if (disposing && components != null)
        components.Dispose();
      base.Dispose(disposing);
    }

    /// <summary>
    /// Layout is suspended on each container while the controls are built and resumed at the end.
    /// The grid's edit and enter handlers and this control's layout handler are wired here.
    /// </summary>
    private void InitializeComponent()
    {
      viewGroupBox = (new Infragistics.Win.Misc.UltraGroupBox());
      elementView = (new L2DView());
      boundaryGroupBox = (new Infragistics.Win.Misc.UltraGroupBox());
      resetRoomsButton = (new Infragistics.Win.Misc.UltraButton());
      boundaryGrid = (new DataGridView());
      letteringColumn = (new DataGridViewTextBoxColumn());
      temperatureColumn = (new DataGridViewTextBoxColumn());
      roomColumn = (new DataGridViewTextBoxColumn());
      splitContainer = (new SplitContainer());
      infoGroupBox = (new Infragistics.Win.Misc.UltraGroupBox());
      infoTextEditor = (new Infragistics.Win.UltraWinEditors.UltraTextEditor());
      ((ISupportInitialize) viewGroupBox).BeginInit();
      viewGroupBox.SuspendLayout();
      ((ISupportInitialize) boundaryGroupBox).BeginInit();
      boundaryGroupBox.SuspendLayout();
      ((ISupportInitialize) boundaryGrid).BeginInit();
      splitContainer.Panel1.SuspendLayout();
      splitContainer.Panel2.SuspendLayout();
      splitContainer.SuspendLayout();
      ((ISupportInitialize) infoGroupBox).BeginInit();
      infoGroupBox.SuspendLayout();
      ((ISupportInitialize) infoTextEditor).BeginInit();
      SuspendLayout();
      viewGroupBox.Controls.Add(elementView);
      viewGroupBox.Dock = DockStyle.Fill;
      viewGroupBox.Location = new Point(0, 0);
      viewGroupBox.Name = TF.L(33338);
      viewGroupBox.Size = new Size(394, 476);
      viewGroupBox.TabIndex = 1;
      viewGroupBox.Text = TF.L(33359);
      elementView.BackColor = Color.White;
      elementView.Dock = DockStyle.Fill;
      elementView.Location = new Point(3, 16);
      elementView.Name = TF.L(33376);
      elementView.Size = new Size(388, 457);
      elementView.TabIndex = 0;
      boundaryGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      boundaryGroupBox.Controls.Add(resetRoomsButton);
      boundaryGroupBox.Controls.Add(boundaryGrid);
      boundaryGroupBox.Location = new Point(0, 166);
      boundaryGroupBox.Name = TF.L(33413);
      boundaryGroupBox.Size = new Size(350, 307);
      boundaryGroupBox.TabIndex = 2;
      boundaryGroupBox.Text = TF.L(33430);
      resetRoomsButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
      resetRoomsButton.Location = new Point(3, 277);
      resetRoomsButton.Name = TF.L(33473);
      resetRoomsButton.Size = new Size(166, 25);
      resetRoomsButton.TabIndex = 5;
      resetRoomsButton.Text = TF.L(33498);
      resetRoomsButton.Click += new EventHandler(resetRoomsButton_Click);
      boundaryGrid.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
      boundaryGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      boundaryGrid.Columns.AddRange(letteringColumn, temperatureColumn, roomColumn);
      boundaryGrid.Location = new Point(3, 16);
      boundaryGrid.Name = TF.L(33513);
      boundaryGrid.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None;
      boundaryGrid.RowHeadersVisible = false;
      boundaryGrid.Size = new Size(344, 258);
      boundaryGrid.TabIndex = 0;
      boundaryGrid.CellEndEdit += new DataGridViewCellEventHandler(boundaryGrid_CellEndEdit);
      boundaryGrid.CellEnter += new DataGridViewCellEventHandler(boundaryGrid_CellEnter);
      letteringColumn.FillWeight = 210f;
      letteringColumn.HeaderText = TF.L(33540);
      letteringColumn.Name = TF.L(33567);
      letteringColumn.ReadOnly = true;
      letteringColumn.Width = 210;
      temperatureColumn.FillWeight = 75f;
      temperatureColumn.HeaderText = TF.L(33590);
      temperatureColumn.Name = TF.L(33611);
      temperatureColumn.ReadOnly = true;
      temperatureColumn.Width = 75;
      roomColumn.FillWeight = 50f;
      roomColumn.HeaderText = TF.L(33626);
      roomColumn.Name = TF.L(33635);
      roomColumn.Resizable = DataGridViewTriState.True;
      roomColumn.Width = 50;
      splitContainer.Dock = DockStyle.Fill;
      splitContainer.FixedPanel = FixedPanel.Panel1;
      splitContainer.Location = new Point(0, 0);
      splitContainer.Name = TF.L(33650);
      splitContainer.Panel1.Controls.Add(infoGroupBox);
      splitContainer.Panel1.Controls.Add(boundaryGroupBox);
      splitContainer.Panel2.Controls.Add(viewGroupBox);
      splitContainer.Size = new Size(748, 476);
      splitContainer.SplitterDistance = 350;
      splitContainer.TabIndex = 3;
      splitContainer.TabStop = false;
      infoGroupBox.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
      infoGroupBox.Controls.Add(infoTextEditor);
      infoGroupBox.Location = new Point(3, 3);
      infoGroupBox.Name = TF.L(33681);
      infoGroupBox.Size = new Size(348, 157);
      infoGroupBox.TabIndex = 3;
      infoGroupBox.Text = TF.L(33696);
      infoTextEditor.Dock = DockStyle.Fill;
      infoTextEditor.Location = new Point(3, 16);
      infoTextEditor.Multiline = true;
      infoTextEditor.Name = TF.L(33711);
      ((Infragistics.Win.UltraWinEditors.EditorButtonControlBase) infoTextEditor).ReadOnly = true;
      infoTextEditor.Size = new Size(342, 138);
      infoTextEditor.TabIndex = 0;
      AutoScaleDimensions = new SizeF(6f, 13f);
      AutoScaleMode = AutoScaleMode.Font;
      Controls.Add(splitContainer);
      Name = TF.L(33728);
      Size = new Size(748, 476);
      Layout += new LayoutEventHandler(DV_Layout);
      ParentChanged += new EventHandler(DV_ParentChanged);
      ((ISupportInitialize) viewGroupBox).EndInit();
      viewGroupBox.ResumeLayout(false);
      ((ISupportInitialize) boundaryGroupBox).EndInit();
      boundaryGroupBox.ResumeLayout(false);
      ((ISupportInitialize) boundaryGrid).EndInit();
      splitContainer.Panel1.ResumeLayout(false);
      splitContainer.Panel2.ResumeLayout(false);
      splitContainer.ResumeLayout(false);
      ((ISupportInitialize) infoGroupBox).EndInit();
      infoGroupBox.ResumeLayout(false);
      infoGroupBox.PerformLayout();
      ((ISupportInitialize) infoTextEditor).EndInit();
      ResumeLayout(false);
    }
  }
}
