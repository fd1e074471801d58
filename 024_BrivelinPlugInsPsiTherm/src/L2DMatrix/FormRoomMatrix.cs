/*
 * Shows a square grid with one row and one column per room of an L2DRoomMatrix, filled with the
 * negated heat-flow entries, and lets the user pick one entry off the diagonal. HandleLoad sizes
 * the form and rebuilds the columns and rows from RoomList. HandleCellClick copies the picked
 * entry and its row and column indices into fields and closes the form, and HandleKeyDown closes
 * it on Escape. After the form closes, the caller reads L2dValueOK, L2dValue, IndI and IndJ, which
 * keep false, 0.0, -1 and -1 unless a valid cell was clicked.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Brivelin.CyCore;
using Brivelin.CyGUI.Base;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm.L2DMatrix
{
	public class FormRoomMatrix : System.Windows.Forms.Form
	{		
		private L2DRoomMatrix m_L2DMatrix;
		/// <summary>
		/// True only after a valid off-diagonal cell was clicked; Escape and an empty matrix set it
		/// false.
		/// </summary>
		private bool m_L2dValueOK = false;
		private double m_L2dValue = 0.0;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.DataGridView mMatrixDataGridView;
		private System.Windows.Forms.DataGridViewTextBoxColumn mColumnRaumNr;
		private System.Windows.Forms.DataGridViewTextBoxColumn mColumnRaumID;
        private int m_IndI = -1;
        /// <summary>
        /// Column index minus the leading room-number column, so IndI and IndJ both index RoomList,
        /// and IndJ also indexes the row's HeatFlowList.
        /// </summary>
        private int m_IndJ = -1;

		public FormRoomMatrix()
		{
			InitRoomMatrix();
		}

		public FormRoomMatrix(L2DRoomMatrix
            matrix)
		{
			InitRoomMatrix();

			m_L2DMatrix		= matrix;
		}

		public bool L2dValueOK
		{
			get {return m_L2dValueOK;}
			set {m_L2dValueOK = value;}
		}

		public double L2dValue
		{
			get {return m_L2dValue;}
			set {m_L2dValue = value;}
		}

		public int IndI 
		{
			get {return m_IndI;}
			set {m_IndI = value;}
		}

		public int IndJ
		{
			get {return m_IndJ;}
			set {m_IndJ = value;}
		}
		/// <summary>
		/// Handler for the Layout event.
		/// </summary>
		private void HandleLayout(object sender, LayoutEventArgs e)
		{
		}

		private void HandleLoad(object sender, EventArgs e)
		{
			try 
			{
				int height, width;

				// Header height times (room count + 3): one for the header, one per room and two
				// spare. With a 22-pixel header and 3 rooms this gives 22 + 22*5 = 132, and 162
				// after the 30 added below.
				height = mColumnRaumNr.HeaderCell.Size.Height + mColumnRaumNr.HeaderCell.Size.Height*(m_L2DMatrix.RoomList.Count + 2);  
				// 50 pixels for the room-number column plus 60 per room column; 3 rooms give 230,
				// then 290 after the 60 added below.
				width =  50 + 60 * m_L2DMatrix.RoomList.Count;

				height += 30;
				width  += 60;
			
				this.Size = new Size(width, height);

			    // This is the current thread's culture, so the change reaches other number
			    // formatting on this thread as well; a read-only culture is left unchanged.
			    System.Globalization.NumberFormatInfo mNumberInfo = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat;
					
				if (mNumberInfo.IsReadOnly == false)
				{
					mNumberInfo.NumberDecimalDigits = 4;
				}	

				DataGridView theGrid = mMatrixDataGridView;
				
				// Clearing drops the mColumnRaumID column added in InitRoomMatrix; re-adding
				// mColumnRaumNr keeps room numbers in column 0, so room i lands in column i+1.
				theGrid.Columns.Clear();
				theGrid.Columns.Add(mColumnRaumNr);

				foreach(L2DRoomData theRoom in m_L2DMatrix.RoomList)
				{
					DataGridViewTextBoxColumn aNewColumn	= new DataGridViewTextBoxColumn();
					
					aNewColumn.FillWeight		= 60;
					aNewColumn.HeaderText		= theRoom.RoomID.ToString();
					aNewColumn.Name				= "L2DMatrixEditor_FormRoomMatrix_DataGridViewIDColumnSpalte" + theRoom.RoomID.ToString();
					aNewColumn.Width			= 60;

					int columnNo = theGrid.Columns.Add(aNewColumn);
				}

				bool IsEmptyHeatFlow = m_L2DMatrix.IsEmptyHeatflow;

				// Rows are rebuilt from empty, so the index returned by Rows.Add equals the room's
				// position in RoomList, which the diagonal test and HandleCellClick rely on.
				theGrid.Rows.Clear();

				foreach(L2DRoomData theRoom in m_L2DMatrix.RoomList)
				{
					int rowIndex			= theGrid.Rows.Add();
					DataGridViewRow theRow	= theGrid.Rows[rowIndex];

					theRow.Tag					= theRoom;

					theRow.Cells[0].Value		= theRoom.RoomID.ToString();
					theRow.Cells[0].ReadOnly	= true;

					// With no heat flows only the room-number column is filled, and any click on a
					// data cell closes the form without a value.
					if (IsEmptyHeatFlow == false)
					{
						for(int i = 0; i < theRoom.HeatFlowList.Count; i++)
						{
							// A room against itself shows "x" instead of a number.
							if (i == rowIndex)
							{
								theRow.Cells[i+1].Style.ForeColor	= System.Drawing.Color.Blue;
								theRow.Cells[i+1].Value				= "x";
							}
							else
							{
								theRow.Cells[i+1].Style.ForeColor	= System.Drawing.Color.Blue;
								// Shows the negated entry with four decimals: a stored 0.1234
								// appears as "-0.1234".
								theRow.Cells[i+1].Value				= String.Format("{0:f4}", -((double)theRoom.HeatFlowList[i]));
							}
							theRow.Cells[i+1].ReadOnly	= true;
						}
					}	
				}

			}
			catch (Exception anExc)
			{
				// A failure while building the grid is only logged; the form stays open with
				// whatever was built.
				Logging.Log(this, anExc.StackTrace, LoggingType.Exception);
			}
		}

		private void HandleCellClick(object sender, DataGridViewCellEventArgs e)
		{
			if (e.ColumnIndex > 0)
			{
				if (m_L2DMatrix.IsEmptyHeatflow || m_L2DMatrix.IsEmptyRoomPairs)
				{
					m_L2dValueOK = false;
					this.Close();
					return;
				}				
				
                // Header clicks give RowIndex -1, which the range check below rejects.
                int indexI = e.RowIndex;
				int indexJ = e.ColumnIndex-1;

				// A diagonal click stores nothing and leaves the form open.
				if (indexI == indexJ)
					return;
				
				if (indexI < 0 || indexI > m_L2DMatrix.RoomList.Count-1)
					return;

				// Reads the raw list entry, not the negated text: clicking a cell showing
				// "-0.1234" yields 0.1234.
				m_L2dValue = ((L2DRoomData)m_L2DMatrix.RoomList[indexI]).HeatFlowList[indexJ];
                m_L2dValueOK = true;
                m_IndI = indexI;
                m_IndJ = indexJ;
				this.Close();
			}	
		}

		private void HandleKeyDown(object sender, KeyEventArgs e)
		{
			// Attached to the grid's KeyDown, so Escape is seen while the grid has focus.
			if (e.KeyData == Keys.Escape)
			{                
				m_L2dValueOK = false;
				this.Close();
			}
		}				
		
		/// <summary>
		/// Releases disposable resources.
		/// </summary>
		/// <param name="disposing">True to dispose managed resources, false otherwise.</param>
		protected override void Dispose(bool disposing)
		{
			if( disposing && components != null) components.Dispose();			
			base.Dispose(disposing);
		}

		#region "Component Designer generated code"

		/// <summary>
		/// Builds the grid with two starting columns, docks it over the form and wires the grid and
		/// form events; HandleLoad later replaces these columns.
		/// </summary>
		private void InitRoomMatrix()
		{
			this.mMatrixDataGridView				= new System.Windows.Forms.DataGridView();
			this.mColumnRaumNr						= new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.mColumnRaumID						= new System.Windows.Forms.DataGridViewTextBoxColumn();
			
			((System.ComponentModel.ISupportInitialize)(this.mMatrixDataGridView)).BeginInit();
			this.SuspendLayout();

			// 
			// DataGridView
			// 
			this.mMatrixDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.mMatrixDataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {this.mColumnRaumNr, this.mColumnRaumID});
			this.mMatrixDataGridView.Dock = System.Windows.Forms.DockStyle.Fill;
			// Cells change only through code, so the grid works as a picker, not an editor.
			this.mMatrixDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
			this.mMatrixDataGridView.Location = new System.Drawing.Point(0, 0);
			this.mMatrixDataGridView.Name = "L2DMatrixEditor_FormRoomMatrix_DataGridView";
			this.mMatrixDataGridView.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None;
			this.mMatrixDataGridView.RowHeadersVisible = false;
			this.mMatrixDataGridView.Size = new System.Drawing.Size(116, 45);
			this.mMatrixDataGridView.TabIndex = 2;
			this.mMatrixDataGridView.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.HandleCellClick);
			this.mMatrixDataGridView.KeyDown += new System.Windows.Forms.KeyEventHandler(this.HandleKeyDown);
			// 
			// mColumnRaumNr
			// 
			this.mColumnRaumNr.FillWeight						= 50F;
			this.mColumnRaumNr.HeaderText						= "L2DMatrixEditor_FormRoomMatrix_DataGridViewRaumNrColumn";
			this.mColumnRaumNr.Name								= "L2DMatrixEditor_FormRoomMatrix_DataGridViewRaumNrColumnName";
			this.mColumnRaumNr.ReadOnly							= true;
			this.mColumnRaumNr.Width							= 50;
			// 
			// mColumnRaumID
			// 
			this.mColumnRaumID.FillWeight						= 60F;
			this.mColumnRaumID.HeaderText						= "L2DMatrixEditor_FormRoomMatrix_mColumnRaumID";
			this.mColumnRaumID.Name								= "L2DMatrixEditor_FormRoomMatrix_mColumnRaumIDName";
			this.mColumnRaumID.Resizable						= System.Windows.Forms.DataGridViewTriState.True;
			this.mColumnRaumID.SortMode							= System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
			this.mColumnRaumID.Width							= 60;

			// 
			// FormRoomMatrix
			// 
			this.AutoScaleDimensions							= new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode									= System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize										= new System.Drawing.Size(116, 45);
			this.Controls.Add(this.mMatrixDataGridView);
			this.MaximizeBox									= false;
			this.MinimizeBox									= false;
			this.Name											= "L2DMatrixEditor_FormRoomMatrix";
			this.ShowIcon										= false;
			this.Text											= "L2DMatrixEditor_FormRoomMatrix_FormRoomMatrixTitel";
			
			// The Layout handler is empty; only Load does work.
			this.Load											+= new System.EventHandler(HandleLoad);
			this.Layout											+= new LayoutEventHandler(HandleLayout);
			((System.ComponentModel.ISupportInitialize)(this.mMatrixDataGridView)).EndInit();
			this.ResumeLayout(false);
		}	
	
		#endregion
	}

}
