/*
 * Edits and shows the two tables of one psi value in a detail dialog: room-to-neighbour heat flow
 * entries (L2dList) and section U-value entries (L2dUValueList), both held in the L2DPsi set
 * through PsiData. Grid row i mirrors list entry i, and the grid's trailing new-row line carries
 * the append caption. Selection, cell-edit, dialog and remove handlers change the list first and
 * then redraw the grid from it. UpdatePsiValue then recomputes the sums shown in the labels and
 * recolours rooms and sections in the layout view of the enclosing CalcPsiValueCrtl.
 * UpdateDialogData moves the check box and remark between controls and data in either direction,
 * guarded by bIsRefreshing. PsiData must be set before the control is laid out or edited, because
 * the handlers dereference it.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraDataGridView;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTabControl;
using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.CyMath;
using Brivelin.CyGUI;
using Brivelin.PrilaZo;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.Boundarys;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;

namespace Brivelin.PlugIns.PsiTherm.L2DMatrix
{
	/// <summary>
	/// Stellt die Tabellen der Kontrollbox der Psi-Werte in der Berechnungsdialogbox dar.
	/// </summary>
	public class TablesPsiValueCrtl : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// True while UpdateDialogData runs. The cell-edit handlers and UpdateDialogData itself
		/// return at once while it is set, so values the code writes into controls are not read
		/// back as user edits.
		/// </summary>
		private bool bIsRefreshing = false;
		/// <summary>
		/// Row index of the last cell clicked or pressed in tableUValue. It starts at 0, and header
		/// clicks (-1) leave it unchanged. The combo close-up handler and the remove button use it.
		/// </summary>
		private int cpLastSelectedUValueRow;
		/// <summary>
		/// Row index of the last cell clicked in tableL2D, stored as is, so a header click stores
		/// -1 and disables the remove button.
		/// </summary>
		private int cpLastSelectedL2dRow;
		/// <summary>
		/// Text of a tableL2D factor cell when editing began. It is written back when the edited
		/// text cannot be evaluated or the row has no list entry.
		/// </summary>
		private string cpSeparatorFactorExpr = "";
		/// <summary>
		/// Text of a tableUValue length or factor cell when editing began, restored on the same
		/// failures as the factor text above.
		/// </summary>
		private string cpSeparatorLenExpr = "";
		/// <summary>
		/// Data being edited. Grid row indices are used directly as indices into its L2dList and
		/// L2dUValueList.
		/// </summary>
		private L2DPsi psiData = null;

		/// <summary>
		/// When false, UpdateHighLightPsiElementInLayout returns without touching the layout view.
		/// RefreshUValueSectionList sets it to true on every layout pass.
		/// </summary>
		private bool onTop = false;

		///
		/// Required designer variable.
		///
		private System.ComponentModel.IContainer components;

		private Infragistics.Win.Misc.UltraGroupBox grpUValueCurve;
		private Infragistics.Win.Misc.UltraGroupBox grpL2D;
		/// <summary>
		/// Columns by index: 0 button with the room pair caption, 1 heat flow times factor, 2
		/// editable factor, 3 deltaT, 4 heat flow times deltaT times factor.
		/// </summary>
		private System.Windows.Forms.DataGridView tableL2D;
		/// <summary>
		/// Columns by index: 0 section picked from cmbQuerschnittName, 1 U value, 2 editable
		/// length, 3 editable factor, 4 product of the three.
		/// </summary>
		private System.Windows.Forms.DataGridView tableUValue;
		private Infragistics.Win.Misc.UltraButton btUValueRemove;
		private Infragistics.Win.Misc.UltraButton btL2dRemove;

		private Infragistics.Win.Misc.UltraPanel ucPanel;
		private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkWithCalc;
		///
		/// Gibt den Text des Statuslabels für die Bemerkungen wieder.
		///
		private Infragistics.Win.Misc.UltraLabel lbRemark;
		///
		/// Stellt die Bemerkung für den Psi-Wert dar.
		///
		private Infragistics.Win.UltraWinEditors.UltraTextEditor edRemark;
		///
		/// Gibt den Text des Statuslabels für die L2D-Summe wieder.
		///
		private Infragistics.Win.Misc.UltraLabel lbSummeL2D;

		///
		/// Gibt den Text des Statuslabels für die berechnete U(L(x))F(x)-Summe wieder.
		///
		private Infragistics.Win.Misc.UltraLabel lbSummeUFx;
		///
		/// Gibt das Box für die psi-Diffenz dar.
		///
		private Infragistics.Win.Misc.UltraGroupBox lbDelta_Value;

		private System.Windows.Forms.DataGridViewButtonColumn Column3;

		private System.Windows.Forms.DataGridViewTextBoxColumn Column1;

		private System.Windows.Forms.DataGridViewTextBoxColumn Column5;

		private System.Windows.Forms.DataGridViewTextBoxColumn Column4;

		private System.Windows.Forms.DataGridViewTextBoxColumn Column6;

		/// <summary>
		/// Its item list is rebuilt on every layout pass in UValueSectionElementList order, so a
		/// selected index is also an index into that list.
		/// </summary>
		private Infragistics.Win.UltraDataGridView.UltraComboEditorColumn cmbQuerschnittName;

		private System.Windows.Forms.DataGridViewTextBoxColumn colUValue;

		private System.Windows.Forms.DataGridViewTextBoxColumn colLength;

		private System.Windows.Forms.DataGridViewTextBoxColumn colFactor;

		///
		/// Gibt die Summe der berechneten U(L(x))F(x).
		///
		private System.Windows.Forms.DataGridViewTextBoxColumn colSum;

		public TablesPsiValueCrtl()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Picking a section in the combo column fills the current row through
			// OnUValueAfterCloseUp1.
			cmbQuerschnittName.AfterCloseUp +=new EventHandler(OnUValueAfterCloseUp1);
		}

		/// <summary>
		/// Plain accessor. Setting it does not redraw the tables; that happens through
		/// UpdateDialogData(false).
		/// </summary>
		public L2DPsi PsiData
		{
			get { return psiData; }
			set { psiData = value; }
		}

		/// <summary>
		/// Ruft ein Flag für das Anzeigen der Parameter im Register oder bei einem anderen Element ab oder legt es fest.
		/// </summary>
		public bool IsOnTop
		{
			get { return onTop; }
			set { onTop = value; }
		}

		private void OnUValueAfterCloseUp(object sender, EventArgs e)
		{
			try
			{
				UltraComboEditorColumn cb = sender as UltraComboEditorColumn;
				if (cb == null)
					return;

				PsiDetailView psiValueDialog = PsiDetailView.FromControl(this);
				if (psiValueDialog == null) return;

				L2DRoomMatrix matr = psiValueDialog.PsiDetailElement.PsiProps.RoomMatrix;

				int idx = cb.ValueList.SelectedIndex;
				if (idx < 0) return;

				// align selected curve on current row
				int row = cpLastSelectedUValueRow;
				if (row >= tableUValue.Rows.Count - 1) return;
				DataGridViewRow aRow = tableUValue.Rows[row];
				L2DUValue sectionElemProps = null;
				if (row >= psiData.L2dUValueList.Count)
				{
					sectionElemProps = new L2DUValue();
					psiData.L2dUValueList.Add(sectionElemProps);
				}
				else
					sectionElemProps = psiData.L2dUValueList[row];


				UValueSectionElement sectionElem = psiValueDialog.UValueSectionElementList[idx]
					as UValueSectionElement;

				sectionElemProps.name = cb.ValueList.SelectedItem.ToString();

				sectionElemProps.uValue = sectionElem.UValProps.UValue;
				aRow.Cells[1].Value = string.Format(AppTexts.ValueFormat,
					sectionElem.UValProps.UValue);

				sectionElemProps.lenght = sectionElem.UValProps.UValueLenght;
				aRow.Cells[2].Value = string.Format(AppTexts.ValueFormat,
					sectionElem.UValProps.UValueLenght);

				sectionElemProps.factor = sectionElem.UValProps.FxValue;
				aRow.Cells[3].Value = string.Format(AppTexts.ValueFormat,
					sectionElem.UValProps.FxValue);

				double l2 = sectionElemProps.uValue * sectionElemProps.lenght *
					sectionElemProps.factor;
				aRow.Cells[4].Value = string.Format(AppTexts.ValueFormat,
					l2);

				int lastRow = tableUValue.Rows.Count - 1;
				DataGridViewRow lastDataRow = tableUValue.Rows[lastRow];
				if ((tableUValue.Rows[lastRow].Cells[0]).Value is string == false)
					tableUValue.Rows[lastRow].Cells[0].Value =
						ResourceHelper.GetString(AppTexts.AppendText);

			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Handles a section picked in the combo column. It fills the L2DUValue for the last
		/// selected row from the chosen UValueSectionElement, redraws the U-value table from the
		/// list, updates the remove button and sums, and then puts the current cell back.
		/// </summary>
		private void OnUValueAfterCloseUp1(object sender, EventArgs e)
		{
			try
			{
				// Sets four decimal places on the current thread's culture number format when it
				// is writable. The other formatting methods begin with the same step.
				NumberFormatInfo cpNumberFormatInfo = System.Threading.Thread.CurrentThread.
					CurrentCulture.NumberFormat;
				if (cpNumberFormatInfo.IsReadOnly == false)
					cpNumberFormatInfo.NumberDecimalDigits = 4;

				UltraComboEditorColumn cb = sender as UltraComboEditorColumn;
				if (cb == null)
					return;

				PsiDetailView psiValueDialog = PsiDetailView.FromControl(this);
				if (psiValueDialog == null)
					return;

				L2DRoomMatrix psiMatr = psiValueDialog.PsiDetailElement.PsiProps.RoomMatrix;

				// Combo items follow UValueSectionElementList order, so this index selects the
				// section read below.
				int addedFactorIdx = cb.ValueList.SelectedIndex;
				if (addedFactorIdx < 0)
					return;

				int row = cpLastSelectedUValueRow;
				// The grid's last row is its new-row line. A pick whose remembered row is at or
				// past that line is ignored.
				if (row >= tableUValue.Rows.Count - 1)
					return;

				DataGridViewRow aRow = tableUValue.Rows[row];

				bool bIsAdd = false;
				L2DUValue sectionElemProps = null;
				// A grid row past the list's end has no entry yet, so a new L2DUValue is appended.
				// bIsAdd then sends the current cell to the last row after the redraw.
				if (row >= psiData.L2dUValueList.Count)
				{
					sectionElemProps = new L2DUValue();
					psiData.L2dUValueList.Add(sectionElemProps);
					bIsAdd = true;
				}
				else
				{
					sectionElemProps = psiData.L2dUValueList[row];
					bIsAdd = false;
				}


				UValueSectionElement sectionElem = psiValueDialog.UValueSectionElementList[
					addedFactorIdx] as UValueSectionElement;

				sectionElemProps.name = cb.ValueList.SelectedItem.ToString();
				sectionElemProps.uValue = sectionElem.UValProps.UValue;
				sectionElemProps.lenght = sectionElem.UValProps.UValueLenght;
				sectionElemProps.factor = sectionElem.UValProps.FxValue;
				// Taking values from a section discards any hand-edited length or factor, so both
				// cells are drawn black again.
				sectionElemProps.customizeFactor = false;
				sectionElemProps.customizeLenght = false;

				// The redraw clears and refills the grid, so aRow no longer belongs to it; the
				// current cell is set from freshly fetched rows below.
				UpdateUiDataInUValueTable(psiValueDialog);

				CheckRemoveUValueBtEnabled();

				UpdatePsiValue();

				if (bIsAdd)
				{
					aRow = tableUValue.Rows[tableUValue.Rows.Count - 1];
					tableUValue.CurrentCell = aRow.Cells[0];
				}
				else
				{
					aRow = tableUValue.Rows[row];
					tableUValue.CurrentCell = aRow.Cells[0];
				}

			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		private void CheckRemoveUValueBtEnabled()
		{
			// Delete is offered only for a data row, meaning neither -1 nor the new-row line.
			// Example: 3 data rows make Rows.Count 4, so rows 0 to 2 enable the button.
			bool bEnabled = ((cpLastSelectedUValueRow >= 0) &&
				(cpLastSelectedUValueRow < tableUValue.Rows.Count - 1));
			btUValueRemove.Enabled = bEnabled;
		}

		/// <summary>
		/// Deletes the entry at the last selected row from the list and the grid at the same index,
		/// keeping row i and entry i paired.
		/// </summary>
		private void OnRemoveUValueBtClick(object sender, EventArgs e)
		{
			try
			{
				PsiDetailView psiValueDialog = PsiDetailView.FromControl(this);
				if (psiValueDialog == null)
				{
					return;
				}

				if (cpLastSelectedUValueRow < 0)
					return;

				if (cpLastSelectedUValueRow >= tableUValue.Rows.Count - 1)
				{
					// last empty row
					return;
				}


				// A grid row with no list entry is dropped by redrawing the grid from the list.
				if (cpLastSelectedUValueRow >= psiData.L2dUValueList.Count)
				{
					UpdateUiDataInUValueTable(psiValueDialog);
					return;
				}

				psiData.L2dUValueList.RemoveAt(cpLastSelectedUValueRow);
				tableUValue.Rows.RemoveAt(cpLastSelectedUValueRow);

				CheckRemoveUValueBtEnabled();
				UpdatePsiValue();
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Hides all object types in the given Visibility, then shows only the four element types
		/// named below. It also sets the drawing mode on psiProps. Either argument may be null, and
		/// its part is then skipped.
		/// </summary>
		private void ResetPsiCalcVisibility(Visibility vst, PsiDetailProperties psiProps)
		{
			if (vst != null)
			{
				vst.SetNoTypesVisible();
				vst.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementPoly));
				vst.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperElementRect));
				vst.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.SuperElements.SuperCrossSecElement));
				vst.SetBaseObjectTypeVisible(typeof(Brivelin.PlugIns.PsiTherm.Elements.UValueSectionElement));
			}

			if (psiProps != null)
			{
				psiProps.SetDrawingElementsModus((int)ePsiThermDrawElementModus.RoomAreaAndAllSupplements);
			}
		}

		/// <summary>
		/// Runs on each Layout event. It rebuilds the combo list from each section's Lettering2 in
		/// list order, marks the control as on top and redraws the layout highlighting.
		/// </summary>
		private void RefreshUValueSectionList(object sender, LayoutEventArgs e)
		{
			try
			{
				PsiDetailView psiValueDialog = PsiDetailView.FromControl(this);
				if (psiValueDialog == null)
				{
					return;
				}

				cmbQuerschnittName.ValueList.ValueListItems.Clear();

				IIBaseObjectEnumerator it = psiValueDialog.UValueSectionElementList.GetEnumerator();
				while (it.MoveNext())
				{
					UValueSectionElement boundProps = it.Current as UValueSectionElement;

					ValueListItem li = cmbQuerschnittName.ValueList.ValueListItems.Add(boundProps.UValProps.Lettering2);
				}

				onTop = true;
				UpdateHighLightPsiElementInLayout();
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Wired to the remark editor's ValueChanged. It copies the check box and remark into
		/// psiData and is ignored while bIsRefreshing is set.
		/// </summary>
		private void OnCheckWithCalcClick(object sender, EventArgs e)
		{
			UpdateDialogData(true);
		}

		/// <summary>
		/// Check box handler. During a refresh, UpdateDialogData(true) returns early and so does
		/// this method, because UpdateDialogData(false) calls OnCheckWithCalcChanged itself after
		/// loading.
		/// </summary>
		private void OnValueChanged(object sender, EventArgs e)
		{
			UpdateDialogData(true);

			if (bIsRefreshing == true)
				return;

			OnCheckWithCalcChanged();
		}

		/// <summary>
		/// Walks up the Parent chain starting above c and returns the nearest CalcPsiValueCrtl, or
		/// null when none encloses it. c itself is not tested.
		/// </summary>
		public static CalcPsiValueCrtl FindCalcPsiValueCrtl(Control c)
		{
			while ((c = c.Parent) != null)
			{
				CalcPsiValueCrtl owner = c as CalcPsiValueCrtl;
				if (owner != null)
					return owner;
			}
			return null;
		}

        /// <summary>
        /// Same walk as FindCalcPsiValueCrtl, looking for the nearest enclosing UltraTabControl.
        /// </summary>
        public static UltraTabControl FindTabCrtl(Control c)
		{
			while ((c = c.Parent) != null)
			{
				UltraTabControl owner = c as UltraTabControl;
				if (owner != null)
					return owner;
			}
			return null;
		}

		/// <summary>
		/// Redraws the enclosing layout view. Every boundary and section element is removed first,
		/// then boundaries are reinserted coloured by their role in the entries, and sections are
		/// marked when a U-value entry names them. It runs only when the active tab is active and
		/// onTop is set.
		/// </summary>
		private void UpdateHighLightPsiElementInLayout()
		{
			try
			{
				UltraTabControl tab = FindTabCrtl(this);
				if (tab == null)
				{
					return;
				}

				if (tab.ActiveTab == null)
					return;

				if ((tab.ActiveTab).Active == false)
					return;

				if (onTop == false)
					return;

				PsiDetailView psiValueDialog = PsiDetailView.FromControl(this);
				if (psiValueDialog == null)
					return;

				CalcPsiValueCrtl psiUI = FindCalcPsiValueCrtl(this);
				if (psiUI == null)
					return;

				L2DRoomMatrix psiMatrix = psiValueDialog.PsiDetailElement.PsiProps.RoomMatrix;

				{
					IIBaseObjectEnumerator it = psiValueDialog.BoundaryElementList.GetEnumerator();
					while (it.MoveNext())
					{
						BoundaryElement bound = it.Current as BoundaryElement;
						psiUI.BoundaryView.View2DRemoved(bound);
					}
				}

				{
					IIBaseObjectEnumerator it = psiValueDialog.UValueSectionElementList.GetEnumerator();
					while (it.MoveNext())
					{
						UValueSectionElement sect = it.Current as UValueSectionElement;
						psiUI.BoundaryView.Deselected(sect);
						psiUI.BoundaryView.View2DRemoved(sect);
					}
				}

				// Tracks boundaries already inserted, so a room's boundary is inserted once in red
				// even when several entries share that room.
				BaseObjectCollList dispList = new BaseObjectCollList();

				foreach (L2Dij l2dij in psiData.L2dList)
				{
					// l2dij.i indexes RoomList, and l2dij.j indexes that room's NeigIdList, which
					// gives the neighbour room id used in the second pass.
					int roomLoc = psiMatrix.RoomList[l2dij.i].RoomID;
					{
						IIBaseObjectEnumerator it = psiValueDialog.BoundaryElementList.GetEnumerator();
						while (it.MoveNext())
						{
							BoundaryElement bound = it.Current as BoundaryElement;
							if (bound.BoundProps.RoomNumber == roomLoc)
							{
								if (dispList.Contains(bound) == false)
								{
									bound.DrawOnlyRoomNumber = false;
									bound.TempColor = Color.Red;
									psiUI.BoundaryView.View2DInserted(bound);
									dispList.Add(bound);
								}
							}
						}
					}


					roomLoc = psiMatrix.RoomList[l2dij.i].
						NeigIdList[l2dij.j];

					{
						IIBaseObjectEnumerator it = psiValueDialog.BoundaryElementList.GetEnumerator();
						while (it.MoveNext())
						{
							BoundaryElement bound = it.Current as BoundaryElement;
							if (bound.BoundProps.RoomNumber == roomLoc)
							{
								bound.DrawOnlyRoomNumber = false;
								// Boundaries of the neighbour room are drawn gray.
								bound.TempColor = Color.Gray;
								psiUI.BoundaryView.View2DInserted(bound);
								int idx = dispList.Add(bound);
							}
						}
					}
				}

				{
					IIBaseObjectEnumerator it = psiValueDialog.BoundaryElementList.GetEnumerator();
					while (it.MoveNext())
					{
						BoundaryElement bound = it.Current as BoundaryElement;
						// Boundaries that no entry uses are inserted with only their room number
						// shown. The flag is cleared right after insertion.
						if (dispList.Contains(bound) == false)
						{
							bound.DrawOnlyRoomNumber = true;
							psiUI.BoundaryView.View2DInserted(bound);
						}
						bound.DrawOnlyRoomNumber = false;
					}
				}

				{
					IIBaseObjectEnumerator it = psiValueDialog.UValueSectionElementList.GetEnumerator();
					while (it.MoveNext())
					{
						UValueSectionElement sect = it.Current as UValueSectionElement;

						L2DUValue uVal = null;
						foreach (L2DUValue u2d in psiData.L2dUValueList)
						{
							// Entry names are matched to Lettering2 ignoring case; the first match
							// is enough.
							if (string.Compare(u2d.name,
								sect.UValProps.Lettering2, true) == 0)
							{
								uVal = u2d;
								break;
							}
						}

						if (uVal != null)
							sect.TempColor = Color.Red;
						else
							sect.TempColor = Color.Empty;
						psiUI.BoundaryView.View2DInserted(sect);
					}
				}



				psiUI.BoundaryView.Refresh();

			}
			catch (System.Exception ex)
			{
                       Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Recomputes the sums from psiData, not from grid text, writes them into the three labels
		/// and then refreshes the layout highlighting.
		/// </summary>
		private void UpdatePsiValue()
		{
			NumberFormatInfo cpNumberFormatInfo = System.Threading.Thread.CurrentThread.
				CurrentCulture.NumberFormat;
			if (cpNumberFormatInfo.IsReadOnly == false)
				cpNumberFormatInfo.NumberDecimalDigits = 4;

			PsiDetailView psiValueDialog = PsiDetailView.FromControl(this);
			if (psiValueDialog == null)
				return;

			L2DRoomMatrix psiMatrix = psiValueDialog.PsiDetailElement.PsiProps.RoomMatrix;

			double l2dSum = psiData.CalcSumL2Dij(psiMatrix);
			double uSum = psiData.CalcSumUVal_UxLxF();
			// Example: an L2D sum of 0.85 and a U·L·F sum of 0.60 give 0.25.
			double delt_uSum = l2dSum - uSum;

			// Unit suffix appended to each of the three label texts.
			string csMinTag = ResourceHelper.GetString(" (W/mK)");
			string sMinTag = ResourceHelper.GetString(AppTexts.SummeL2D);
			sMinTag += string.Format(AppTexts.ValueFormat,
				l2dSum);
			sMinTag += csMinTag;
			lbSummeL2D.Text = sMinTag;

			sMinTag = ResourceHelper.GetString(AppTexts.UxLxFSum);
			sMinTag += string.Format(AppTexts.ValueFormat,
				uSum);
			sMinTag += csMinTag;
			lbSummeUFx.Text = sMinTag;

			sMinTag = ResourceHelper.GetString(AppTexts.PsiWPsiValue);
			// The difference is shown only when at least one U-value entry exists; otherwise the
			// delta box shows only its caption text.
			if (psiData.L2dUValueList.Count > 0)
			{
				sMinTag += string.Format(
					AppTexts.SummeL2D_m_UxLxFSum_eq_Delta_PsiValue,
					l2dSum, uSum, delt_uSum);
				sMinTag += csMinTag;
			}
			lbDelta_Value.Text = sMinTag;

			UpdateHighLightPsiElementInLayout();
		}

		private void OnCheckWithCalcChanged()
		{
			// Shows both tables and the delta box, and enables the remark, only when the box is
			// ticked. psiData is left unchanged either way.
			bool bEnabled = chkWithCalc.Checked;

			lbRemark.Enabled = bEnabled;
			edRemark.Enabled = bEnabled;

			grpL2D.Visible = bEnabled;
			grpUValueCurve.Visible = bEnabled;
			lbDelta_Value.Visible = bEnabled;
		}

		/// <summary>
		/// Rebuilds both grids from psiData, the L2D table first. A failure is logged and leaves
		/// the grids as far as they got.
		/// </summary>
		private void UpdateDataInUValueTable(PsiDetailView psiValueDialog)
		{
			try
			{
				L2DRoomMatrix psiMatrix = psiValueDialog.PsiDetailElement.PsiProps.RoomMatrix;

				UpdateUiDataInLenFxLTable(psiValueDialog);
				UpdateUiDataInUValueTable(psiValueDialog);
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Clears tableL2D, writes one row per L2dList entry and puts the append caption on the
		/// trailing new-row line.
		/// </summary>
		private void UpdateUiDataInLenFxLTable(PsiDetailView psiValueDialog)
		{
			try
			{
				NumberFormatInfo cpNumberFormatInfo = System.Threading.Thread.CurrentThread.
					CurrentCulture.NumberFormat;
				if (cpNumberFormatInfo.IsReadOnly == false)
					cpNumberFormatInfo.NumberDecimalDigits = 4;

				L2DRoomMatrix psiMatrix = psiValueDialog.PsiDetailElement.PsiProps.RoomMatrix;

				tableL2D.Rows.Clear();

				// One row is added per entry before filling, so row cnt pairs with entry cnt.
				foreach (L2Dij u in psiData.L2dList)
				{
					int bla = tableL2D.Rows.Add();
				}

				int cnt = 0;
				foreach (L2Dij l2dij in psiData.L2dList)
				{
					DataGridViewRow aLocRow = null;
					if (cnt >= tableL2D.Rows.Count)
					{
						int rowSeq = tableL2D.Rows.Add();
						aLocRow = tableL2D.Rows[rowSeq];
					}
					else
						aLocRow = tableL2D.Rows[cnt];

					// RoomList[i] gives the room; its NeigIdList[j] and HeatFlowList[j] give the
					// neighbour and the heat flow at the same index j.
					int roomId = psiMatrix.RoomList[l2dij.i].RoomID;
					int neigId = psiMatrix.RoomList[l2dij.i].
						NeigIdList[l2dij.j];

					DataGridViewButtonCell dc = aLocRow.Cells[0]
						as DataGridViewButtonCell;
					string sCaption = AppTexts.TR +
						roomId.ToString() + AppTexts.IC +
						neigId.ToString() + AppTexts.RP;

					dc.Value = sCaption;

					///
					/// Gibt die Heiflußmenge an.
					///
					aLocRow.Cells[1].Value = string.Format(
						AppTexts.ValueFormat,
						-psiMatrix.RoomList[l2dij.i].HeatFlowList[l2dij.j] * l2dij.factor);
					///
					/// Gibt den Faktor an.
					///
					aLocRow.Cells[2].Value = string.Format(
						AppTexts.ValueFormat,
						l2dij.factor);

					double deltaT = l2dij.deltaT;
					aLocRow.Cells[3].Value = string.Format(
						AppTexts.ValueFormat, deltaT);

					// Example: heat flow -0.5 with deltaT 20 and factor 2 puts 1.0 in column 1 and
					// 20.0 in column 4. The sign flip turns a negative heat flow positive.
					double l2d = -psiMatrix.RoomList[l2dij.i].HeatFlowList[l2dij.j] *
						deltaT * l2dij.factor;
					aLocRow.Cells[4].Value = string.Format(
						AppTexts.ValueFormat,
						l2d);

					// Increase Row-Loop
					cnt++;
				}

				// Rows.Count - 1 is the new-row line, which exists even when the list is empty.
				int LastDataRow = tableL2D.Rows.Count - 1;
				DataGridViewRow lastLocRow = tableL2D.Rows[LastDataRow];
				DataGridViewButtonCell dc1 = lastLocRow.Cells[0]
					as DataGridViewButtonCell;
				dc1.Value = ResourceHelper.GetString(AppTexts.AppendText);
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Clears tableUValue and writes one row per L2dUValueList entry. Hand-set lengths and
		/// factors are drawn in red.
		/// </summary>
		private void UpdateUiDataInUValueTable(PsiDetailView psiValueDialog)
		{
			NumberFormatInfo cpNumberFormatInfo = System.Threading.Thread.CurrentThread.
				CurrentCulture.NumberFormat;
			if (cpNumberFormatInfo.IsReadOnly == false)
				cpNumberFormatInfo.NumberDecimalDigits = 4;
			tableUValue.Rows.Clear();

			foreach (L2DUValue u in psiData.L2dUValueList)
			{
				{
					int bla = tableUValue.Rows.Add();
				}
			}
			for (int i = 0; i < psiData.L2dUValueList.Count; i++)
			{
				L2DUValue sectionElemProps = psiData.L2dUValueList[i];
				DataGridViewRow aLocRow = tableUValue.Rows[i];

				aLocRow.Cells[0].Value = sectionElemProps.name;

				aLocRow.Cells[1].Value = string.Format(
					AppTexts.ValueFormat,
					sectionElemProps.uValue);

				if (sectionElemProps.customizeLenght)
					aLocRow.Cells[2].Style.ForeColor = Color.Red;
				else
					aLocRow.Cells[2].Style.ForeColor = Color.Black;

				aLocRow.Cells[2].Value = string.Format(
					AppTexts.ValueFormat,
					sectionElemProps.lenght);

				if (sectionElemProps.customizeFactor)
					aLocRow.Cells[3].Style.ForeColor = Color.Red;
				else
					aLocRow.Cells[3].Style.ForeColor = Color.Black;

				aLocRow.Cells[3].Value = string.Format(
					AppTexts.ValueFormat,
					sectionElemProps.factor);

				// Example: U 0.4, length 2.5 and factor 1.0 give 1.0.
				double dSum = sectionElemProps.uValue*sectionElemProps.lenght*sectionElemProps.factor;
				/// Gibt den Summenwert der Berechnung an.
				aLocRow.Cells[4].Value = string.Format(
					AppTexts.ValueFormat,
					dSum);
			}
			// additional
			int LastDataRow = tableUValue.Rows.Count - 1;
			// The trailing new-row line gets the append caption.
			tableUValue.Rows[LastDataRow].Cells[0].Value = ResourceHelper.GetString(AppTexts.AppendText);
		}

		/// <summary>
		/// With false, loads psiData into the controls and redraws the tables and sums. With true,
		/// stores the check box and remark into psiData.
		/// </summary>
		public void UpdateDialogData(bool updateDialogData)
		{
			try
			{
				// Don't update the UI when it's in a refreshing state.
				if (bIsRefreshing == true)
				{
					return;
				}

				PsiDetailView psiValueDialog = PsiDetailView.FromControl(this);
				if (psiValueDialog == null)
				{
					return;
				}
				// Set before controls are written. Setting chkWithCalc.Checked raises
				// CheckedChanged, and without the flag that handler would store the old edRemark
				// text into psiData.Remark before the next line loads it.
				bIsRefreshing = true;

				if (updateDialogData == false)
				{
					// copy internal data to ui
					if (psiData != null)
					{
						chkWithCalc.Checked = psiData.WithCalculation;
						edRemark.Text = psiData.Remark;
					}
					UpdateDataInUValueTable(psiValueDialog);
					OnCheckWithCalcChanged();
					UpdatePsiValue();
				}
				else
				{
					if (psiData != null)
					{
						psiData.WithCalculation = chkWithCalc.Checked;
						psiData.Remark = edRemark.Text;
					}
				}
				bIsRefreshing = false;
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
				// Cleared here as well, or one failure would block every later update.
				bIsRefreshing = false;
			}
		}

		private void CheckRemoveBtEnabled()
		{
			// Same rule as CheckRemoveUValueBtEnabled, applied to tableL2D.
			bool bEnabled = (cpLastSelectedL2dRow >= 0) && (cpLastSelectedL2dRow < tableL2D.Rows.Count - 1);
			btL2dRemove.Enabled = bEnabled;
		}

		/// <summary>
		/// A click in column 0 opens FormRoomMatrix to pick a room (IndI) and neighbour (IndJ).
		/// When the pick is confirmed, the row and its L2Dij entry are filled, and a new entry is
		/// appended for a row past the list's end.
		/// </summary>
		private void OnTableL2DCellClick(object sender, DataGridViewCellEventArgs e)
		{
			try
			{
				PsiDetailView psiValueDialog = PsiDetailView.FromControl(this);
				if (psiValueDialog == null)
				{
					return;
				}

				cpLastSelectedL2dRow = e.RowIndex;
				CheckRemoveBtEnabled();

				if (e.ColumnIndex == 0)
				{
					NumberFormatInfo cpNumberFormatInfo = System.Threading.Thread.CurrentThread.
						CurrentCulture.NumberFormat;
					if (cpNumberFormatInfo.IsReadOnly == false)
						cpNumberFormatInfo.NumberDecimalDigits = 4;


					FormRoomMatrix l2dValueDlg = new FormRoomMatrix(
						psiValueDialog.PsiDetailElement.PsiProps.RoomMatrix);

					DialogResult dlgResult = l2dValueDlg.ShowDialog();
					if (l2dValueDlg.L2dValueOK == true)
					{
						// A pick on the new-row line first adds a data row ahead of it and gives
						// the new trailing line the append caption, so e.RowIndex then names the
						// added row.
						if (e.RowIndex >= tableL2D.Rows.Count - 1)
						{
							tableL2D.Rows.Add(1);
							int LastDataRow = tableL2D.Rows.Count - 1;
							(tableL2D.Rows[LastDataRow]
								.Cells[0] as DataGridViewButtonCell).Value =
								ResourceHelper.GetString(AppTexts.AppendText);
						}

						DataGridViewRow aRow = tableL2D.Rows[e.RowIndex];

						L2DRoomData l2dRoomData = psiValueDialog.PsiDetailElement.PsiProps.RoomMatrix.
							RoomList[l2dValueDlg.IndI];

						int roomId = l2dRoomData.RoomID;
						int neigId = l2dRoomData.
							NeigIdList[l2dValueDlg.IndJ];

						DataGridViewButtonCell dc = aRow.Cells[0]
							as DataGridViewButtonCell;
						string sCaption = AppTexts.TR +
							roomId.ToString() + AppTexts.IC +
							neigId.ToString() + AppTexts.RP;

						dc.Value = sCaption;

						aRow.Cells[1].Value = string.Format(
							AppTexts.ValueFormat,
							-l2dRoomData.HeatFlowList[l2dValueDlg.IndJ]);

						// calculate deltaT
						double minT = 0;
						// deltaT spans both rooms. Room range 5..20 and neighbour range -10..18
						// give minT -10, maxT 20 and deltaT 30. If either lookup fails, deltaT is
						// 0.
						double maxT = 0;
						if (psiValueDialog.GetMinMaxTemperature(roomId, 0, out minT, out maxT) == true)
						{
							double minT2 = 0;
							double maxT2 = 0;
							if (psiValueDialog.GetMinMaxTemperature(neigId, 0, out minT2, out maxT2) == true)
							{
								minT = Math.Min(minT, minT2);
								maxT = Math.Max(maxT, maxT2);
							}
							else
							{
								maxT = minT = 0;
							}
						}
						else
						{
							maxT = minT = 0;
						}
						double delT = maxT - minT;
						aRow.Cells[3].Value = string.Format(
							AppTexts.ValueFormat,
							delT);

						// The value shown here leaves out the row factor. It is shown again with
						// the factor of the list entry once that entry is known.
						double l2d = -l2dRoomData.HeatFlowList[l2dValueDlg.IndJ]
							* delT;
						aRow.Cells[4].Value = string.Format(
							AppTexts.ValueFormat,
							l2d);

						L2Dij loctListEntry = null;
						// A new entry gets IndI, IndJ and delT through its constructor. An
						// existing entry keeps its factor and only has its indices and deltaT
						// replaced.
						if (e.RowIndex >= psiData.L2dList.Count)
						{
							loctListEntry = new L2Dij(l2dValueDlg.IndI,
								l2dValueDlg.IndJ, delT);

							psiData.L2dList.Add(loctListEntry);
						}
						else
						{
							loctListEntry = psiData.L2dList[e.RowIndex];
							loctListEntry.i = l2dValueDlg.IndI;
							loctListEntry.j = l2dValueDlg.IndJ;
							loctListEntry.deltaT = delT;
						}

						// Columns 1, 2 and 4 are written again using the entry's factor.
						aRow.Cells[2].Value = string.Format(
							AppTexts.ValueFormat,
							loctListEntry.factor);
						aRow.Cells[1].Value = string.Format(
							AppTexts.ValueFormat,
							-l2dRoomData.HeatFlowList[l2dValueDlg.IndJ] * loctListEntry.factor);
						aRow.Cells[4].Value = string.Format(
							AppTexts.ValueFormat,
							l2d * loctListEntry.factor);
					}
					// The picker is disposed after either outcome, and the sums are refreshed even
					// when nothing was picked.
					l2dValueDlg.Dispose();

					// make changes visible
					UpdatePsiValue();
				}
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		private void OnTableL2DCellBeginEdit(object sender,
			DataGridViewCellCancelEventArgs e)
		{
			// Cleared first, so a refresh, a header cell or another column leaves an empty text to
			// restore.
			cpSeparatorFactorExpr = "";
			if (bIsRefreshing == true) { return; }
			if (e.RowIndex < 0) return;

			if (e.ColumnIndex == 2)
			{
				DataGridViewRow aRow = tableL2D.Rows[e.RowIndex];
				cpSeparatorFactorExpr = aRow.Cells[e.ColumnIndex].Value as string;
			}
		}

		/// <summary>
		/// Evaluates the edited factor text with TextCalculator. A bad expression restores the old
		/// text and shows a message. A row without a list entry only gets its text restored. A
		/// valid value becomes the entry's factor, followed by a redraw of the table and sums.
		/// </summary>
		private void OnTableL2DCellEndEdit(object sender,
			DataGridViewCellEventArgs e)
		{
			try
			{
				if (bIsRefreshing == true)
				{
					return;
				}
				if (e.RowIndex < 0) return;

				NumberFormatInfo cpNumberFormatInfo = System.Threading.Thread.CurrentThread.
					CurrentCulture.NumberFormat;
				if (cpNumberFormatInfo.IsReadOnly == false)
					cpNumberFormatInfo.NumberDecimalDigits = 4;

				TextCalculatorResult res = TextCalculatorResult.Ok;
				if (e.ColumnIndex == 2)
				{
					PsiDetailView psiValueDialog = PsiDetailView.FromControl(this);
					if (psiValueDialog == null)
						return;

					DataGridViewRow aRow = tableL2D.Rows[e.RowIndex];
					// An emptied cell has a null value and gets its old text back.
					if (aRow.Cells[e.ColumnIndex].Value != null)
					{
						double d = TextCalculator.Calculate(aRow.Cells[e.ColumnIndex].Value as string,  out res);

						if (res != TextCalculatorResult.Ok)
						{
							aRow.Cells[e.ColumnIndex].Value = cpSeparatorFactorExpr;
							DialogResult dlgRes = MessageBox.Show(
								ResourceHelper.GetString(AppTexts.MessageWritTheExpressionCorrectly));
						}
						else
						{
							if (e.RowIndex >= psiData.L2dList.Count)
							{
								aRow.Cells[e.ColumnIndex].Value = cpSeparatorFactorExpr;
								return;
							}
							psiData.L2dList[e.RowIndex].factor = d;
							UpdateUiDataInLenFxLTable(psiValueDialog);
							UpdatePsiValue();
						}
					}
					else
					{
						aRow.Cells[e.ColumnIndex].Value = cpSeparatorFactorExpr;
					}
				}
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Removes the selected L2D entry from the list and the grid. Unlike the U-value remove, a
		/// grid row with no list entry is left in place.
		/// </summary>
		private void OnRemoveL2dBtClick(object sender, EventArgs e)
		{
			try
			{
				PsiDetailView psiValueDialog = PsiDetailView.FromControl(this);
				if (psiValueDialog == null)
				{
					return;
				}

				if (cpLastSelectedL2dRow < 0)
					return;

				if (cpLastSelectedL2dRow >= tableL2D.Rows.Count - 1)
				{
					return;
				}

				if (cpLastSelectedL2dRow >= psiData.L2dList.Count)
				{
					return;
				}

				psiData.L2dList.RemoveAt(cpLastSelectedL2dRow);
				tableL2D.Rows.RemoveAt(cpLastSelectedL2dRow);

				CheckRemoveBtEnabled();

				UpdatePsiValue();
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		private void OnSectionViewTableCellEndEdit(object sender,
			DataGridViewCellEventArgs e)
		{
		}

		private void OnTableUValueCellBeginEdit(object sender,
			DataGridViewCellCancelEventArgs e)
		{
			try
			{
				cpSeparatorLenExpr = "";
				if (bIsRefreshing == true) return;

				if (e.RowIndex < 0) return;

				// Length and factor edits share one saved text, since only one cell is edited at a
				// time.
				if (e.ColumnIndex == 2 || e.ColumnIndex == 3)
				{
					DataGridViewRow aRow = tableUValue.Rows[e.RowIndex];
					cpSeparatorLenExpr = aRow.Cells[e.ColumnIndex].Value as string;
				}
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		/// <summary>
		/// Same evaluation as OnTableL2DCellEndEdit, applied to the length (column 2) or factor
		/// (column 3) of a U-value entry.
		/// </summary>
		private void OnTableUValueCellEndEdit(object sender,
			DataGridViewCellEventArgs e)
		{
			try
			{
				if (bIsRefreshing == true)
				{
					return;
				}
				if (e.RowIndex < 0) return;

				NumberFormatInfo cpNumberFormatInfo = System.Threading.Thread.CurrentThread.
					CurrentCulture.NumberFormat;
				if (cpNumberFormatInfo.IsReadOnly == false)
					cpNumberFormatInfo.NumberDecimalDigits = 4;

				TextCalculatorResult res = TextCalculatorResult.Ok;
				if (e.ColumnIndex == 2 || e.ColumnIndex == 3)
				{
					PsiDetailView psiValueDialog = PsiDetailView.FromControl(this);
					if (psiValueDialog == null)
						return;

					DataGridViewRow aRow = tableUValue.Rows[e.RowIndex];
					if (aRow.Cells[e.ColumnIndex].Value != null)
					{
						double d = TextCalculator.Calculate((aRow.Cells[e.ColumnIndex].Value as string), out res);

						if (res != TextCalculatorResult.Ok)
						{
							aRow.Cells[e.ColumnIndex].Value = cpSeparatorLenExpr;
							DialogResult dlgRes = MessageBox.Show(
								ResourceHelper.GetString(AppTexts.MessageWritTheExpressionCorrectly));
						}
						else
						{
							if (e.RowIndex >= psiData.L2dUValueList.Count)
							{
								aRow.Cells[e.ColumnIndex].Value = cpSeparatorLenExpr;
								return;
							}
							// A typed value sets its customize flag. The redraw shows the cell in
							// red, and a later combo pick clears the flag.
							switch (e.ColumnIndex)
							{
								case 2: // Len
									psiData.L2dUValueList[e.RowIndex].lenght = d;
									psiData.L2dUValueList[e.RowIndex].customizeLenght = true;
									break;
								case 3: // F
									psiData.L2dUValueList[e.RowIndex].factor = d;
									psiData.L2dUValueList[e.RowIndex].customizeFactor = true;
									break;
							}

							UpdateUiDataInUValueTable(psiValueDialog);
							UpdatePsiValue();
						}
					}
					else
					{
						aRow.Cells[e.ColumnIndex].Value = cpSeparatorLenExpr;
					}
				}
			}
			catch (System.Exception ex)
			{
				Logging.Log(this, ex.StackTrace, LoggingType.Debug);
			}
		}

		/// <summary>
		/// CellClick and CellMouseDown both land in these handlers, so the remembered row follows
		/// even a press without a click. Header rows (-1) keep the previous row.
		/// </summary>
		private void OnTableUValueCellClick(object sender,
			DataGridViewCellEventArgs e)
		{
			if (e.RowIndex >= 0)
			{
				cpLastSelectedUValueRow = e.RowIndex;
			}
			CheckRemoveUValueBtEnabled();
		}

		private void OnTableUValueCellClick(object sender,
			DataGridViewCellMouseEventArgs e)
		{
			if (e.RowIndex >= 0)
			{
				cpLastSelectedUValueRow = e.RowIndex;
			}
			CheckRemoveUValueBtEnabled();
		}

		///
		/// Clean up any resources being used.
		///
		protected override void Dispose(bool disposing)
		{
			// Disposes the designer's component container, which holds the combo column's
			// components, before the base cleanup.
			if (disposing) { if (components != null) { components.Dispose(); } }
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		///
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		///
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle6 = new System.Windows.Forms.DataGridViewCellStyle();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TablesPsiValueCrtl));
			Infragistics.Win.ValueList valueList15 = new Infragistics.Win.ValueList(0);
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle7 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle8 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle9 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle10 = new System.Windows.Forms.DataGridViewCellStyle();
			this.grpUValueCurve = new Infragistics.Win.Misc.UltraGroupBox();
			this.lbSummeUFx = new Infragistics.Win.Misc.UltraLabel();
			this.btUValueRemove = new Infragistics.Win.Misc.UltraButton();
			this.tableUValue = new System.Windows.Forms.DataGridView();
			this.grpL2D = new Infragistics.Win.Misc.UltraGroupBox();
			this.lbSummeL2D = new Infragistics.Win.Misc.UltraLabel();
			this.btL2dRemove = new Infragistics.Win.Misc.UltraButton();
			this.tableL2D = new System.Windows.Forms.DataGridView();
			this.ucPanel = new Infragistics.Win.Misc.UltraPanel();
			this.edRemark = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
			this.lbRemark = new Infragistics.Win.Misc.UltraLabel();
			this.chkWithCalc = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
			this.lbDelta_Value = new Infragistics.Win.Misc.UltraGroupBox();
			this.Column3 = new System.Windows.Forms.DataGridViewButtonColumn();
			this.Column1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Column6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.cmbQuerschnittName = new Infragistics.Win.UltraDataGridView.UltraComboEditorColumn(this.components);
			this.colUValue = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colLength = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colFactor = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.colSum = new System.Windows.Forms.DataGridViewTextBoxColumn();
			((System.ComponentModel.ISupportInitialize)(this.grpUValueCurve)).BeginInit();
			this.grpUValueCurve.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.tableUValue)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.grpL2D)).BeginInit();
			this.grpL2D.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.tableL2D)).BeginInit();
			this.ucPanel.ClientArea.SuspendLayout();
			this.ucPanel.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.edRemark)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.chkWithCalc)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.lbDelta_Value)).BeginInit();
			this.SuspendLayout();
			// 
			// grpUValueCurve
			// 
			this.grpUValueCurve.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right));
			this.grpUValueCurve.Controls.Add(this.lbSummeUFx);
			this.grpUValueCurve.Controls.Add(this.btUValueRemove);
			this.grpUValueCurve.Controls.Add(this.tableUValue);
			this.grpUValueCurve.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.grpUValueCurve.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOnBorder;
			this.grpUValueCurve.Location = new System.Drawing.Point(3, 261);
			this.grpUValueCurve.Name = "grpUValueCurve";
			this.grpUValueCurve.Size = new System.Drawing.Size(395, 212);
			this.grpUValueCurve.TabIndex = 4;
			this.grpUValueCurve.Text = "Wärmedurchgangskoeffizient (Heat transition coeff. / U-values)";
			this.grpUValueCurve.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
			// 
			// lbSummeUFx
			// 
			this.lbSummeUFx.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			appearance3.TextVAlignAsString = "Middle";
			this.lbSummeUFx.Appearance = appearance3;
			this.lbSummeUFx.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.lbSummeUFx.Location = new System.Drawing.Point(176, 184);
			this.lbSummeUFx.Name = "lbSummeUFx";
			this.lbSummeUFx.Size = new System.Drawing.Size(213, 21);
			this.lbSummeUFx.TabIndex = 11;
			this.lbSummeUFx.Text = "Sum  UxLxF";
			// 
			// btUValueRemove
			// 
			this.btUValueRemove.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.btUValueRemove.Location = new System.Drawing.Point(3, 184);
			this.btUValueRemove.Name = "btUValueRemove";
			this.btUValueRemove.Size = new System.Drawing.Size(102, 23);
			this.btUValueRemove.TabIndex = 3;
			this.btUValueRemove.Text = "Löschen (Delete)";
			this.btUValueRemove.Click += new System.EventHandler(this.OnRemoveUValueBtClick);
			// 
			// tableUValue
			// 
			this.tableUValue.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableUValue.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.tableUValue.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.cmbQuerschnittName,
            this.colUValue,
            this.colLength,
            this.colFactor,
            this.colSum});
			this.tableUValue.Location = new System.Drawing.Point(3, 18);
			this.tableUValue.Name = "tableUValue";
			this.tableUValue.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None;
			this.tableUValue.Size = new System.Drawing.Size(390, 161);
			this.tableUValue.TabIndex = 2;
			this.tableUValue.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.OnSectionViewTableCellEndEdit);
			this.tableUValue.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.OnTableUValueCellBeginEdit);
			this.tableUValue.CellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.OnTableUValueCellClick);
			this.tableUValue.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.OnTableUValueCellEndEdit);
			this.tableUValue.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.OnTableUValueCellClick);
			// 
			// grpL2D
			// 
			this.grpL2D.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.grpL2D.Controls.Add(this.lbSummeL2D);
			this.grpL2D.Controls.Add(this.btL2dRemove);
			this.grpL2D.Controls.Add(this.tableL2D);
			this.grpL2D.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.grpL2D.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOnBorder;
			this.grpL2D.Location = new System.Drawing.Point(3, 58);
			this.grpL2D.Name = "grpL2D";
			this.grpL2D.Size = new System.Drawing.Size(395, 203);
			this.grpL2D.TabIndex = 4;
			this.grpL2D.Text = "Wärmeleitwert-Richtungen (Heat flow directions)";
			this.grpL2D.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
			// 
			// lbSummeL2D
			// 
			this.lbSummeL2D.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			appearance2.TextVAlignAsString = "Middle";
			this.lbSummeL2D.Appearance = appearance2;
			this.lbSummeL2D.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.lbSummeL2D.Location = new System.Drawing.Point(176, 175);
			this.lbSummeL2D.Name = "lbSummeL2D";
			this.lbSummeL2D.Size = new System.Drawing.Size(213, 21);
			this.lbSummeL2D.TabIndex = 11;
			this.lbSummeL2D.Text = "Sum L2Dij   ";
			// 
			// btL2dRemove
			// 
			this.btL2dRemove.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
			this.btL2dRemove.Location = new System.Drawing.Point(3, 174);
			this.btL2dRemove.Name = "btL2dRemove";
			this.btL2dRemove.Size = new System.Drawing.Size(102, 23);
			this.btL2dRemove.TabIndex = 3;
			this.btL2dRemove.Text = "Löschen (Delete)";
			this.btL2dRemove.Click += new System.EventHandler(this.OnRemoveL2dBtClick);
			// 
			// tableL2D
			// 
			this.tableL2D.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tableL2D.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.tableL2D.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Column3,
            this.Column1,
            this.Column5,
            this.Column4,
            this.Column6});
			this.tableL2D.Location = new System.Drawing.Point(3, 18);
			this.tableL2D.Name = "tableL2D";
			this.tableL2D.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None;
			this.tableL2D.Size = new System.Drawing.Size(392, 150);
			this.tableL2D.TabIndex = 2;
			this.tableL2D.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.OnTableL2DCellBeginEdit);
			this.tableL2D.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.OnTableL2DCellEndEdit);
			this.tableL2D.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.OnTableL2DCellClick);
			// 
			// ucPanel
			// 
			// 
			// ucPanel.ClientArea
			// 
			this.ucPanel.ClientArea.Controls.Add(this.edRemark);
			this.ucPanel.ClientArea.Controls.Add(this.lbRemark);
			this.ucPanel.ClientArea.Controls.Add(this.chkWithCalc);
			this.ucPanel.ClientArea.Controls.Add(this.lbDelta_Value);
			this.ucPanel.ClientArea.Controls.Add(this.grpL2D);
			this.ucPanel.ClientArea.Controls.Add(this.grpUValueCurve);
			this.ucPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ucPanel.Location = new System.Drawing.Point(0, 0);
			this.ucPanel.Name = "ucPanel";
			this.ucPanel.Size = new System.Drawing.Size(401, 497);
			this.ucPanel.TabIndex = 5;
			// 
			// edRemark
			// 
			this.edRemark.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.edRemark.Location = new System.Drawing.Point(123, 29);
			this.edRemark.Name = "edRemark";
			this.edRemark.Size = new System.Drawing.Size(275, 21);
			this.edRemark.TabIndex = 11;
			this.edRemark.ValueChanged += new System.EventHandler(this.OnCheckWithCalcClick);
			// 
			// lbRemark
			// 
			appearance1.TextVAlignAsString = "Middle";
			this.lbRemark.Appearance = appearance1;
			this.lbRemark.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.lbRemark.Location = new System.Drawing.Point(3, 28);
			this.lbRemark.Name = "lbRemark";
			this.lbRemark.Size = new System.Drawing.Size(105, 21);
			this.lbRemark.TabIndex = 10;
			this.lbRemark.Text = "Bemerkung (Notes)";
			// 
			// chkWithCalc
			// 
			this.chkWithCalc.Location = new System.Drawing.Point(6, 4);
			this.chkWithCalc.Name = "chkWithCalc";
			this.chkWithCalc.Size = new System.Drawing.Size(141, 20);
			this.chkWithCalc.TabIndex = 5;
			this.chkWithCalc.Text = "Berechnung Berücksichtigen (Take into account)";
			this.chkWithCalc.CheckedChanged += new System.EventHandler(this.OnValueChanged);
			// 
			// lbDelta_Value
			// 
			this.lbDelta_Value.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.lbDelta_Value.HeaderBorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
			this.lbDelta_Value.HeaderPosition = Infragistics.Win.Misc.GroupBoxHeaderPosition.TopOnBorder;
			this.lbDelta_Value.Location = new System.Drawing.Point(3, 474);
			this.lbDelta_Value.Name = "lbDelta_Value";
			this.lbDelta_Value.Size = new System.Drawing.Size(395, 21);
			this.lbDelta_Value.TabIndex = 4;
			this.lbDelta_Value.Text = "Psi (W/mK)";
			this.lbDelta_Value.ViewStyle = Infragistics.Win.Misc.GroupBoxViewStyle.Office2003;
			// 
			// Column3
			// 
			dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			dataGridViewCellStyle1.BackColor = System.Drawing.Color.White;
			this.Column3.DefaultCellStyle = dataGridViewCellStyle1;
			this.Column3.FillWeight = 80F;
			this.Column3.HeaderText = "Bezeichnung (Label)";
			this.Column3.Name = "Column3";
			this.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.True;
			this.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
			this.Column3.Text = "Wählen";
			this.Column3.Width = 80;
			// 
			// Column1
			// 
			dataGridViewCellStyle2.BackColor = System.Drawing.Color.White;
			this.Column1.DefaultCellStyle = dataGridViewCellStyle2;
			this.Column1.FillWeight = 70F;
			this.Column1.HeaderText = "Wert W/mK (Value)";
			this.Column1.Name = "Column1";
			this.Column1.ReadOnly = true;
			this.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.True;
			this.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			this.Column1.Width = 70;
			// 
			// Column5
			// 
			dataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.Column5.DefaultCellStyle = dataGridViewCellStyle3;
			this.Column5.FillWeight = 60F;
			this.Column5.HeaderText = "Faktor [-] (Factor)";
			this.Column5.Name = "Column5";
			this.Column5.Width = 60;
			// 
			// Column4
			// 
			dataGridViewCellStyle4.BackColor = System.Drawing.Color.White;
			this.Column4.DefaultCellStyle = dataGridViewCellStyle4;
			this.Column4.FillWeight = 70F;
			this.Column4.HeaderText = "Faktor [-] (Factor)";
			this.Column4.Name = "Column4";
			this.Column4.ReadOnly = true;
			this.Column4.Width = 70;
			// 
			// Column6
			// 
			dataGridViewCellStyle5.BackColor = System.Drawing.Color.White;
			this.Column6.DefaultCellStyle = dataGridViewCellStyle5;
			this.Column6.FillWeight = 75F;
			this.Column6.HeaderText = "Wert W/mK (Value)";
			this.Column6.Name = "Column6";
			this.Column6.ReadOnly = true;
			this.Column6.Width = 75;
			// 
			// cmbQuerschnittName
			// 
			dataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(224)))), ((int)(((byte)(224)))), ((int)(((byte)(224)))));
			this.cmbQuerschnittName.DefaultCellStyle = dataGridViewCellStyle6;
			this.cmbQuerschnittName.DefaultNewRowValue = ((object)(resources.GetObject("cmbQuerschnittName.DefaultNewRowValue")));
			this.cmbQuerschnittName.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.Default;
			this.cmbQuerschnittName.FillWeight = 80F;
			this.cmbQuerschnittName.HeaderText = "Wählen (Select)";
			this.cmbQuerschnittName.Name = "cmbQuerschnittName";
			this.cmbQuerschnittName.Resizable = System.Windows.Forms.DataGridViewTriState.True;
			this.cmbQuerschnittName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
			this.cmbQuerschnittName.ValueList = valueList15;
			this.cmbQuerschnittName.Width = 80;
			// 
			// colUValue
			// 
			dataGridViewCellStyle7.BackColor = System.Drawing.Color.White;
			this.colUValue.DefaultCellStyle = dataGridViewCellStyle7;
			this.colUValue.FillWeight = 70F;
			this.colUValue.HeaderText = "Psi-Wert W/mK (Psi-value)";
			this.colUValue.Name = "colUValue";
			this.colUValue.ReadOnly = true;
			this.colUValue.Resizable = System.Windows.Forms.DataGridViewTriState.True;
			this.colUValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			this.colUValue.Width = 70;
			// 
			// colLength
			// 
			dataGridViewCellStyle8.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.colLength.DefaultCellStyle = dataGridViewCellStyle8;
			this.colLength.FillWeight = 70F;
			this.colLength.HeaderText = "Wert (Value)";
			this.colLength.Name = "colLength";
			this.colLength.Width = 70;
			// 
			// colFactor
			// 
			dataGridViewCellStyle9.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
			this.colFactor.DefaultCellStyle = dataGridViewCellStyle9;
			this.colFactor.FillWeight = 60F;
			this.colFactor.HeaderText = "Faktor [-] (Factor)";
			this.colFactor.Name = "colFactor";
			this.colFactor.Width = 60;
			// 
			// colSum
			// 
			dataGridViewCellStyle10.BackColor = System.Drawing.Color.White;
			this.colSum.DefaultCellStyle = dataGridViewCellStyle10;
			this.colSum.FillWeight = 75F;
			this.colSum.HeaderText = "Wert W/mK (Value)";
			this.colSum.Name = "colSum";
			this.colSum.Width = 75;
			// 
			// TablesPsiValueCrtl
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackColor = System.Drawing.Color.Transparent;
			this.Controls.Add(this.ucPanel);
			this.Name = "TablesPsiValueCrtl";
			this.Size = new System.Drawing.Size(401, 497);
			this.Layout += new System.Windows.Forms.LayoutEventHandler(this.RefreshUValueSectionList);
			((System.ComponentModel.ISupportInitialize)(this.grpUValueCurve)).EndInit();
			this.grpUValueCurve.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.tableUValue)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.grpL2D)).EndInit();
			this.grpL2D.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.tableL2D)).EndInit();
			this.ucPanel.ClientArea.ResumeLayout(false);
			this.ucPanel.ClientArea.PerformLayout();
			this.ucPanel.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.edRemark)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.chkWithCalc)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.lbDelta_Value)).EndInit();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
