/*
 * Lets the user mark which cross-section elements of a detail view lie on earth. A grid lists each
 * non-hole element whose first material is an AECMaterial, showing its opaque fill colour,
 * bounding-box width and height, and material name, next to an L2DView schematic.
 * UpdateDialogData(false) fills the grid from the PsiDetailView found for this control and tags
 * each row with its element. The schematic's PMEvent runs InitVisibilities, which limits the
 * visible types, creates the shared colour element m_CE and redraws. Clicking a checkbox writes
 * IsSoleOnEarth back to the row's element, and CECheckUpdate redraws every tagged element filled
 * or unfilled by that flag.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using System.Globalization;
using System.Threading;

using Brivelin.CyCore;
using Brivelin.CyCore.Collections;
using Brivelin.PlugIns.PsiTherm.Elements;
using Brivelin.PlugIns.PsiTherm.Elements.SuperElements;
using Brivelin.CyMath.Geo2D;
using Brivelin.CyAEC.Materials;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm.L2DMatrix {
	/// <summary>
	/// Hosts the info text, the element grid and the schematic; the grid's first column holds the
	/// on-earth flag, which is read through the isChecked overloads.
	/// </summary>
	public class WallSolePage1Crtl : UserControl {
		#region Member
		/// <summary>
		/// Re-entrancy guard for UpdateDialogData: while it is true, a call made during a refill
		/// returns without refilling again.
		/// </summary>
		private bool m_bUpdatingControlData;
		/// <summary>
		/// Set by InitVisibilities; CECheckUpdate does nothing until it exists.
		/// </summary>
		private PsiColorElement m_CE;
		#endregion Member

		#region Designer members
		private System.ComponentModel.IContainer components = null;
		private SplitContainer splitContainer1;
		private UltraGroupBox ultraGroupBoxMaterials;
		private DataGridView dataGrid1;
		private UltraGroupBox ultraGroupBoxSchematic;
		private L2DView cv1;
		private UltraGroupBox ultraGroupBoxInfo;
		private UltraTextEditor ultraTextEditor1;
		private DataGridViewCheckBoxColumn colOnEarth;
		private DataGridViewTextBoxColumn colWidth;
		private DataGridViewTextBoxColumn colHeight;
		private DataGridViewTextBoxColumn colMaterial;
		#endregion Designer members

		#region Constructor

		public WallSolePage1Crtl() {
			InitializeComponent();
			// InitVisibilities runs whenever the schematic raises its PMEvent, and that is what
			// first sets m_CE.
			cv1.PMEventHandler += new L2DView.PMEvent(InitVisibilities);

		}

		#endregion Constructor

		#region Initialization on demand

		protected override void InitLayout() {
			// Builds the read-only info text from three resource strings joined by
			// LoggingMsgId.cBR, before the base layout runs.
			this.ultraTextEditor1.Text = ResourceHelper.GetString(LoggingMsgId.EO_SOLE_ON_EARTH);
			this.ultraTextEditor1.Text += LoggingMsgId.cBR;
			this.ultraTextEditor1.Text += ResourceHelper.GetString(LoggingMsgId.EO_SOLE_ON_EARTH_INFO);
			this.ultraTextEditor1.Text += LoggingMsgId.cBR;
			this.ultraTextEditor1.Text += ResourceHelper.GetString(LoggingMsgId.EO_SOLE_ON_EARTH_INFO2);
			base.InitLayout();

		}
		#endregion Initialization on demand

		#region Support methods

		/// <summary>
		/// Sets row iRow's checkbox so that isChecked, which reads EditedFormattedValue first,
		/// reports bIsOnEarth straight after loading; a bad row index is logged and leaves the cell
		/// unchanged.
		/// </summary>
		void cv1_SchemLoaded(int iRow, bool bIsOnEarth) {
			try {

				DataGridViewCheckBoxCell checkbCell = this.dataGrid1.Rows[iRow].Cells[0] as DataGridViewCheckBoxCell;
				if (checkbCell != null) {

					// in order to update current and selected data correctly, value and EditedFormattedValue must be set!
					checkbCell.Value = bIsOnEarth;
					checkbCell.EditingCellValueChanged = true;
					checkbCell.EditingCellFormattedValue = bIsOnEarth;
				} // if (checkbCell != null)
			} catch (Exception e) {
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
		} // cv1_SchemLoaded()

		/// <summary>
		/// Looks up column 0 of row iRow; an out-of-range index such as -1 throws, is logged, and
		/// yields false.
		/// </summary>
		bool isChecked(int iRow) {
			try {
				DataGridViewCheckBoxCell checkbCell = dataGrid1.Rows[iRow].Cells[0] as DataGridViewCheckBoxCell;
				return isChecked(checkbCell);
			} catch (Exception e) {
				Logging.Log(this, e.StackTrace, LoggingType.Error);
				return false;
			}
		} //isChecked()


		bool isChecked(DataGridViewRow dvRow) {
			try {
				DataGridViewCheckBoxCell checkbCell = dvRow.Cells[0] as DataGridViewCheckBoxCell;
				return isChecked(checkbCell);
			} catch (Exception e) {
				Logging.Log(this, e.StackTrace, LoggingType.Error);
				return false;
			}
		}


		/// <summary>
		/// Returns false for a null cell and for a cell where neither value is a bool.
		/// </summary>
		bool isChecked(DataGridViewCheckBoxCell checkbCell) {

			if (checkbCell != null) {
			
				// EditedFormattedValue is the value for editing the current cell. 
				// Value is the value of a cell when it is not in edit mode.

				// Which value must get checked?
				if (checkbCell.EditedFormattedValue is bool) {			// when control is very fast activated
					return (bool)checkbCell.EditedFormattedValue;
				}
				if (checkbCell.Value is bool) {							// when control is unchanged loaded
					return (bool)checkbCell.Value;
				}
				return false;
			} // if(checkbCell != null)



			return false;
		}  // IsChecked()

		/// <summary>
		/// fill datagrid with content
		/// </summary>
		void FillControlData(PsiDetailView dv) {
			try {
				// Sets three decimal digits on the current thread's culture when that format is
				// writable; the change stays on the thread after this method returns.
				NumberFormatInfo cultureObj = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat;
				if (!cultureObj.IsReadOnly) {
					cultureObj.NumberDecimalDigits = 3;
				}

				// Rows are rebuilt from scratch, so row indices follow only this call's add order.
				this.dataGrid1.Rows.Clear();
					  
				// read data from schematic
				foreach (ISuperElement el in dv.SuperElements) {
					// CECheckUpdate later sets this again from IsSoleOnEarth.
					el.TempFillSchematic = false;		// just to make sure something gets drawn when changes appear

					// Only the first material counts; an element without an AECMaterial there gets
					// no row.
					AECMaterial mat = el.SuperProps.Materials[0] as AECMaterial;
					if (mat != null) {

						// nicht als Material aufgeführt werden Öffnungen u.ä.
						if (!el.SuperProps.IsHole) {

							int iRowNr = this.dataGrid1.Rows.Add();
							DataGridViewRow row = this.dataGrid1.Rows[iRowNr];
							// The tag links the row to its element; the click handler and
							// CECheckUpdate read it back.
							row.Tag = el;

							Color col = el.SuperProps.FillProps.FillColor;
							// Alpha is forced to 255, so a fill colour with alpha 80 appears fully
							// opaque in the checkbox cell.
							row.Cells[0].Style.BackColor = Color.FromArgb(255, col);				// workaround: darf nie durchscheinend sein
							bool boolValue = el.SuperProps.IsSoleOnEarth;
							cv1_SchemLoaded(iRowNr, boolValue);

							// Width and height come from the element's 2D bounding box and are
							// formatted with the shared format string under the culture set above.
							BBox2 bbox = el.GetBBox2D();
							row.Cells[1].Value = String.Format(WallSolePage1Crtl_baseStrs.st00001, bbox.Width);			
							row.Cells[2].Value = String.Format(WallSolePage1Crtl_baseStrs.st00001, bbox.Height);

							row.Cells[3].Value = mat.Name;

						} // if (!el.SuperProps.IsHole)
					} // if (mat != null)
				} // foreach


			} catch (Exception e) {
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
		}

		/// <summary>
		/// update colorelement in schematic
		/// </summary>
		void CECheckUpdate() {
			try {
				// Without the colour element nothing is redrawn; it exists only after
				// InitVisibilities has run.
				if (m_CE == null) {
					return;
				}

				// reset colors
				foreach (DataGridViewRow dgRow in dataGrid1.Rows) {
					ISuperElement el = dgRow.Tag as ISuperElement;
					if (el != null) {
						bool boolValue = el.SuperProps.IsSoleOnEarth;
						// Elements flagged on earth are drawn filled and the others unfilled; each
						// element is passed to View2DInserted, then the view is refreshed once.
						el.TempFillSchematic = boolValue;
						this.cv1.View2DInserted(el as BaseObject);
					}
				} // foreach
				this.cv1.Refresh();
			} catch (Exception e) {
				Logging.Log(this, e.StackTrace, LoggingType.Error);
			}
		}


		#endregion Support methods

		#region Public properties

		/// <summary>
		/// transfer data from to datacontainer.Solver
		/// </summary>
		/// <param name="updateDialogData">true: update Richtlinie, false: update Schalter im Dialog</param>
		public void UpdateDialogData(bool updateDialogData) {
			try {

				// A call that arrives while a fill is in progress returns at once.
				if (m_bUpdatingControlData) {
					return;
				}

				// get datacontainer		
				PsiDetailView dv = PsiDetailView.FromControl(this);
				if (dv == null) {
					return;
				}

				m_bUpdatingControlData = true;

				// Only false does any work, by refilling the grid from the view; true just sets
				// and clears the guard.
				if (!updateDialogData) {
					FillControlData(dv);
				}

				m_bUpdatingControlData = false;

			} catch (Exception e) {
				Logging.Log(this, e.StackTrace, LoggingType.Error);
				// The guard is cleared on failure too, otherwise every later call would return
				// early.
				m_bUpdatingControlData = false;
			}
		} // UpdateDialogData ()

		#endregion Public properties

		#region Initialization

		void InitVisibilities(Visibility Vis, PsiDetailProperties Prp) {


			// Visibility
			if (Vis != null) {
				// Hides everything, then shows only the three super-element types.
				Vis.SetNoTypesVisible();
				Vis.SetBaseObjectTypeVisible(typeof(SuperElementPoly));
				Vis.SetBaseObjectTypeVisible(typeof(SuperElementRect));
				Vis.SetBaseObjectTypeVisible(typeof(SuperCrossSecElement));
			}

			// Properties: enable detailing
			if (Prp != null) {
				Prp.SetDrawingElementsModus(1);
			}

			// draw superelements for checking of boundaries
			PsiDetailView dv = PsiDetailView.FromControl(this);
			if (dv != null) {                                                                 
				// A new colour element is created on each event, replacing the previous m_CE, and
				// is marked view-specific before the redraw.
				PsiColorProperties ceP = new PsiColorProperties(typeof(PsiColorElement), (int)DRAWING_MODE.DEFAULTMODE);
				m_CE = new PsiColorElement(dv.PsiDetailElement.Document, ceP);
				m_CE.IsViewSpecific = true;

				CECheckUpdate();
			}


		} // InitVisibilities()

		#endregion Initialization

		private void cv1_1D_Loaded(object sender, LayoutEventArgs e) {
		}

		private void dataGrid1_CellClick(object sender, DataGridViewCellEventArgs e) {
		
		}

		private void dataGrid1_CellMouseDown(object sender, DataGridViewCellEventArgs e) {
			// The state is read before the bounds checks, so for a header click (RowIndex -1)
			// isChecked logs the failed lookup and returns false.
			bool boolValue = isChecked(e.RowIndex);

			try {
				if ((e.RowIndex >= 0) && (e.ColumnIndex == 0)) {

					// last row of datgrid is always clicked, since the last row is not completly in view area
					// exit if last row is not complete visibility area
					if (e.RowIndex >= (dataGrid1.Rows.Count - 1)) {
						return;
					}


					ISuperElement el = dataGrid1.Rows[e.RowIndex].Tag as ISuperElement;
					if (el != null) {

						// Writes the checkbox state back to the element, then redraws all rows.
						el.SuperProps.IsSoleOnEarth = boolValue;

						CECheckUpdate();
					} // if element not deleted inbetween
				}
			} catch { }
		} //dataGrid1_CellMouseDown()

		private void dataGrid1_CellValuePushed(object sender, DataGridViewCellValueEventArgs e) {
		}

		#region Component Designer generated code

		/// <summary>
		/// Disposes the designer components only on explicit disposal, then the base control.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds the layout: Panel1, holding the info box and the grid, keeps its width when the
		/// control is resized; the grid's CellContentClick goes to dataGrid1_CellMouseDown, and the
		/// control's Layout event goes to cv1_1D_Loaded.
		/// </summary>
		private void InitializeComponent() {
			this.splitContainer1 = new SplitContainer();
			this.ultraGroupBoxInfo = new UltraGroupBox();
			this.ultraTextEditor1 = new UltraTextEditor();
			this.ultraGroupBoxMaterials = new UltraGroupBox();
			this.dataGrid1 = new DataGridView();
			this.ultraGroupBoxSchematic = new UltraGroupBox();
			this.colOnEarth = new DataGridViewCheckBoxColumn();
			this.colWidth = new DataGridViewTextBoxColumn();
			this.colHeight = new DataGridViewTextBoxColumn();
			this.colMaterial = new DataGridViewTextBoxColumn();
			this.cv1 = new L2DView();
			this.splitContainer1.Panel1.SuspendLayout();
			this.splitContainer1.Panel2.SuspendLayout();
			this.splitContainer1.SuspendLayout();
			((ISupportInitialize)(this.ultraGroupBoxInfo)).BeginInit();
			this.ultraGroupBoxInfo.SuspendLayout();
			((ISupportInitialize)(this.ultraTextEditor1)).BeginInit();
			((ISupportInitialize)(this.ultraGroupBoxMaterials)).BeginInit();
			this.ultraGroupBoxMaterials.SuspendLayout();
			((ISupportInitialize)(this.dataGrid1)).BeginInit();
			((ISupportInitialize)(this.ultraGroupBoxSchematic)).BeginInit();
			this.ultraGroupBoxSchematic.SuspendLayout();
			this.SuspendLayout();
			// 
			// splitContainer1
			// 
			this.splitContainer1.Dock = DockStyle.Fill;
			this.splitContainer1.FixedPanel = FixedPanel.Panel1;
			this.splitContainer1.Location = new Point(0, 0);
			this.splitContainer1.Name = StringTable.Get(33650);
			this.splitContainer1.Panel1.Controls.Add(this.ultraGroupBoxInfo);
			this.splitContainer1.Panel1.Controls.Add(this.ultraGroupBoxMaterials);
			this.splitContainer1.Panel2.Controls.Add(this.ultraGroupBoxSchematic);
			this.splitContainer1.Size = new Size(748, 476);
			this.splitContainer1.SplitterDistance = 336;
			this.splitContainer1.TabIndex = 4;
			this.splitContainer1.TabStop = false;
			// 
			// ultraGroupBoxInfo
			// 
			this.ultraGroupBoxInfo.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this.ultraGroupBoxInfo.Controls.Add(this.ultraTextEditor1);
			this.ultraGroupBoxInfo.Location = new Point(6, 3);
			this.ultraGroupBoxInfo.Name = StringTable.Get(33681);
			this.ultraGroupBoxInfo.Size = new Size(324, 114);
			this.ultraGroupBoxInfo.TabIndex = 4;
			this.ultraGroupBoxInfo.Text = StringTable.Get(33696);
			// 
			// ultraTextEditor1
			// 
			this.ultraTextEditor1.Dock = DockStyle.Fill;
			this.ultraTextEditor1.Location = new Point(3, 16);
			this.ultraTextEditor1.Multiline = true;
			this.ultraTextEditor1.Name = StringTable.Get(33711);
			this.ultraTextEditor1.ReadOnly = true;
			this.ultraTextEditor1.Size = new Size(318, 95);
			this.ultraTextEditor1.TabIndex = 0;
			// 
			// ultraGroupBoxMaterials
			// 
			this.ultraGroupBoxMaterials.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			this.ultraGroupBoxMaterials.Controls.Add(this.dataGrid1);
			this.ultraGroupBoxMaterials.Location = new Point(6, 123);
			this.ultraGroupBoxMaterials.Name = StringTable.Get(33932);
			this.ultraGroupBoxMaterials.Size = new Size(327, 347);
			this.ultraGroupBoxMaterials.TabIndex = 1;
			this.ultraGroupBoxMaterials.Text = StringTable.Get(36936);
			// 
			// dataGrid1
			// 
			this.dataGrid1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dataGrid1.Columns.AddRange(new DataGridViewColumn[] {
				this.colOnEarth,
				this.colWidth,
				this.colHeight,
				this.colMaterial});
			this.dataGrid1.Dock = DockStyle.Fill;
			this.dataGrid1.Location = new Point(3, 16);
			this.dataGrid1.Name = StringTable.Get(33513);
			this.dataGrid1.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None;
			this.dataGrid1.RowHeadersVisible = false;
			this.dataGrid1.Size = new Size(321, 328);
			this.dataGrid1.TabIndex = 1;
			this.dataGrid1.CellClick += new DataGridViewCellEventHandler(this.dataGrid1_CellClick);
			this.dataGrid1.CellValuePushed += new DataGridViewCellValueEventHandler(this.dataGrid1_CellValuePushed);
			this.dataGrid1.CellContentClick += new DataGridViewCellEventHandler(this.dataGrid1_CellMouseDown);
			// 
			// ultraGroupBoxSchematic
			// 
			this.ultraGroupBoxSchematic.Controls.Add(this.cv1);
			this.ultraGroupBoxSchematic.Dock = DockStyle.Fill;
			this.ultraGroupBoxSchematic.Location = new Point(0, 0);
			this.ultraGroupBoxSchematic.Name = StringTable.Get(33338);
			this.ultraGroupBoxSchematic.Size = new Size(408, 476);
			this.ultraGroupBoxSchematic.TabIndex = 2;
			this.ultraGroupBoxSchematic.Text = StringTable.Get(33359);
			// 
			// colOnEarth
			// 
			this.colOnEarth.FillWeight = 50F;
			this.colOnEarth.HeaderText = StringTable.Get(36977);
			this.colOnEarth.Name = StringTable.Get(36994);
			this.colOnEarth.Resizable = DataGridViewTriState.True;
			this.colOnEarth.SortMode = DataGridViewColumnSortMode.Automatic;
			this.colOnEarth.Width = 61;
			// 
			// colWidth
			// 
			this.colWidth.FillWeight = 50F;
			this.colWidth.HeaderText = StringTable.Get(37007);
			this.colWidth.Name = StringTable.Get(37020);
			this.colWidth.Width = 50;
			// 
			// colHeight
			// 
			this.colHeight.FillWeight = 50F;
			this.colHeight.HeaderText = StringTable.Get(37037);
			this.colHeight.Name = StringTable.Get(37046);
			this.colHeight.Width = 50;
			// 
			// colMaterial
			// 
			this.colMaterial.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
			this.colMaterial.FillWeight = 250F;
			this.colMaterial.HeaderText = StringTable.Get(26760);
			this.colMaterial.Name = StringTable.Get(37065);
			this.colMaterial.Resizable = DataGridViewTriState.True;
			this.colMaterial.SortMode = DataGridViewColumnSortMode.NotSortable;
			this.colMaterial.Width = 41;
			// 
			// cv1
			// 
			this.cv1.BackColor = Color.White;
			this.cv1.Dock = DockStyle.Fill;
			this.cv1.Location = new Point(3, 16);
			this.cv1.Name = StringTable.Get(33376);
			this.cv1.Size = new Size(402, 457);
			this.cv1.TabIndex = 0;
			// 
			// WallSolePage1Crtl
			// 
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this.splitContainer1);
			this.Name = StringTable.Get(37080);
			this.Size = new Size(748, 476);
			this.Layout += new LayoutEventHandler(this.cv1_1D_Loaded);
			this.splitContainer1.Panel1.ResumeLayout(false);
			this.splitContainer1.Panel2.ResumeLayout(false);
			this.splitContainer1.ResumeLayout(false);
			((ISupportInitialize)(this.ultraGroupBoxInfo)).EndInit();
			this.ultraGroupBoxInfo.ResumeLayout(false);
			this.ultraGroupBoxInfo.PerformLayout();
			((ISupportInitialize)(this.ultraTextEditor1)).EndInit();
			((ISupportInitialize)(this.ultraGroupBoxMaterials)).EndInit();
			this.ultraGroupBoxMaterials.ResumeLayout(false);
			((ISupportInitialize)(this.dataGrid1)).EndInit();
			((ISupportInitialize)(this.ultraGroupBoxSchematic)).EndInit();
			this.ultraGroupBoxSchematic.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#endregion Component Designer generated code

	}
}
