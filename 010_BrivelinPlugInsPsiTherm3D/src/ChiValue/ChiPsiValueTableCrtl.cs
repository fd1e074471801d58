/*
 * Wraps a grid and a navigator toolbar around one PsiValueList, with both bound through a single
 * BindingSource. The grid has five fixed columns bound to Name, Value, Unit, Format and Result,
 * and the last of these is read-only. Owners reach the list through PsiList, change it in place,
 * and then call UpdateContent so the grid shows the change. BindingSourceOfTable lets them listen
 * to binding events.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Brivelin.PrilaZo;

namespace Brivelin.PlugIns.PsiTherm3D.ChiValue {
	/**
	* @brief Implements the Editor for Psi-Values via a DataGridView!
	*/
	public class ChiPsiValueTableCrtl : UserControl	{
		private IContainer components;

		private BindingSource psiValueListBindingSource;
        private BindingNavigator psiValueListbindingNavigator;
        private ToolStripButton toolStripButton_AddNewItem;
        private ToolStripLabel toolStripCountLabel;
        private ToolStripButton toolStripButton_DeleteItem;
        private ToolStripButton toolStripButton_MoveFirstItem;
        private ToolStripButton toolStripButton_MovePreviousItem;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripTextBox toolStripItemPostionTextBox;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripButton toolStripButton_MoveNextItem;
        private ToolStripButton toolStripButton_MoveLastItem;
        private ToolStripSeparator toolStripSeparator3;
        private DataGridView uiCtrl_Veriables_Table;
        private DataGridViewTextBoxColumn name;
        private DataGridViewTextBoxColumn valueDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn unitDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn formatDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn result;
		/// <summary>
		/// No code here assigns another list, so the reference returned by PsiList stays the one
		/// the grid shows.
		/// </summary>
		private PsiValueList psiValueList = new PsiValueList();

		public ChiPsiValueTableCrtl() {
			InitializeComponent();
		}

        /// <summary>
        /// Liste der Vaiablen.
        /// </summary>
        public PsiValueList PsiList 
        {
            get { return psiValueList; }
        }

        /// <summary>
        /// Update der Anzeige.
        /// </summary>
        internal void UpdateContent()
        {
            // The list is bound on the first call only. Before that the binding source has no data
            // source, so the grid stays empty.
            if (this.psiValueListBindingSource.DataSource == null)
            {
                this.psiValueListBindingSource.DataSource = psiValueList;
            }

            // Passing true makes bound controls reread both the items and the property schema,
            // which picks up values changed in place.
            psiValueListBindingSource.ResetBindings(true);
            uiCtrl_Veriables_Table.Update();
        }

        /// <summary>
        /// Liefert die Binidngsource der internen Tabelle.
        /// </summary>
        public BindingSource BindingSourceOfTable
        {
            get { return psiValueListBindingSource; }
        }

		protected override void Dispose(bool disposing)	{
			if (disposing)	{
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// With AutoGenerateColumns off, only the columns added here appear, whatever other
		/// properties the list's items have.
		/// </summary>
		private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ChiPsiValueTableCrtl));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            this.psiValueListBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.psiValueListbindingNavigator = new System.Windows.Forms.BindingNavigator(this.components);
            this.toolStripButton_AddNewItem = new System.Windows.Forms.ToolStripButton();
            this.toolStripCountLabel = new System.Windows.Forms.ToolStripLabel();
            this.toolStripButton_DeleteItem = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton_MoveFirstItem = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton_MovePreviousItem = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripItemPostionTextBox = new System.Windows.Forms.ToolStripTextBox();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButton_MoveNextItem = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton_MoveLastItem = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.uiCtrl_Veriables_Table = new System.Windows.Forms.DataGridView();
            this.name = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.valueDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.unitDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.formatDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.result = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.psiValueListBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.psiValueListbindingNavigator)).BeginInit();
            this.psiValueListbindingNavigator.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uiCtrl_Veriables_Table)).BeginInit();
            this.SuspendLayout();
            // 
            // psiValueListbindingNavigator
            // 
            this.psiValueListbindingNavigator.AddNewItem = this.toolStripButton_AddNewItem;
            this.psiValueListbindingNavigator.BackColor = System.Drawing.Color.Transparent;
            this.psiValueListbindingNavigator.BindingSource = this.psiValueListBindingSource;
            this.psiValueListbindingNavigator.CountItem = this.toolStripCountLabel;
            this.psiValueListbindingNavigator.DeleteItem = this.toolStripButton_DeleteItem;
            this.psiValueListbindingNavigator.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButton_MoveFirstItem,
            this.toolStripButton_MovePreviousItem,
            this.toolStripSeparator1,
            this.toolStripItemPostionTextBox,
            this.toolStripCountLabel,
            this.toolStripSeparator2,
            this.toolStripButton_MoveNextItem,
            this.toolStripButton_MoveLastItem,
            this.toolStripSeparator3,
            this.toolStripButton_AddNewItem,
            this.toolStripButton_DeleteItem});
            this.psiValueListbindingNavigator.Location = new System.Drawing.Point(0, 0);
            this.psiValueListbindingNavigator.MoveFirstItem = this.toolStripButton_MoveFirstItem;
            this.psiValueListbindingNavigator.MoveLastItem = this.toolStripButton_MoveLastItem;
            this.psiValueListbindingNavigator.MoveNextItem = this.toolStripButton_MoveNextItem;
            this.psiValueListbindingNavigator.MovePreviousItem = this.toolStripButton_MovePreviousItem;
            this.psiValueListbindingNavigator.Name = "psiValueListbindingNavigator";
            this.psiValueListbindingNavigator.PositionItem = this.toolStripItemPostionTextBox;
            this.psiValueListbindingNavigator.Size = new System.Drawing.Size(520, 25);
            this.psiValueListbindingNavigator.TabIndex = 0;
            this.psiValueListbindingNavigator.Text = "psiValueListbindingNavigator";
            // 
            // toolStripButton_AddNewItem
            // 
            this.toolStripButton_AddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton_AddNewItem.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton_AddNewItem.Image")));
            this.toolStripButton_AddNewItem.Name = "toolStripButton_AddNewItem";
            this.toolStripButton_AddNewItem.RightToLeftAutoMirrorImage = true;
            this.toolStripButton_AddNewItem.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton_AddNewItem.Text = "Neues Element hinzufügen";
            // 
            // toolStripCountLabel
            // 
            this.toolStripCountLabel.Name = "toolStripCountLabel";
            this.toolStripCountLabel.Size = new System.Drawing.Size(44, 22);
            this.toolStripCountLabel.Text = "von {0}";
            this.toolStripCountLabel.ToolTipText = "Gesamtanzahl der Elemente";
            // 
            // toolStripButton_DeleteItem
            // 
            this.toolStripButton_DeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton_DeleteItem.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton_DeleteItem.Image")));
            this.toolStripButton_DeleteItem.Name = "toolStripButton_DeleteItem";
            this.toolStripButton_DeleteItem.RightToLeftAutoMirrorImage = true;
            this.toolStripButton_DeleteItem.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton_DeleteItem.Text = "Daten löschen";
            // 
            // toolStripButton_MoveFirstItem
            // 
            this.toolStripButton_MoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton_MoveFirstItem.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton_MoveFirstItem.Image")));
            this.toolStripButton_MoveFirstItem.Name = "toolStripButton_MoveFirstItem";
            this.toolStripButton_MoveFirstItem.RightToLeftAutoMirrorImage = true;
            this.toolStripButton_MoveFirstItem.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton_MoveFirstItem.Text = "Erstes Element";
            // 
            // toolStripButton_MovePreviousItem
            // 
            this.toolStripButton_MovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton_MovePreviousItem.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton_MovePreviousItem.Image")));
            this.toolStripButton_MovePreviousItem.Name = "toolStripButton_MovePreviousItem";
            this.toolStripButton_MovePreviousItem.RightToLeftAutoMirrorImage = true;
            this.toolStripButton_MovePreviousItem.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton_MovePreviousItem.Text = "Vorheriges Element";
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripItemPostionTextBox
            // 
            this.toolStripItemPostionTextBox.AccessibleName = "Position";
            this.toolStripItemPostionTextBox.AutoSize = false;
            this.toolStripItemPostionTextBox.Name = "toolStripItemPostionTextBox";
            this.toolStripItemPostionTextBox.Size = new System.Drawing.Size(50, 23);
            this.toolStripItemPostionTextBox.Text = "0";
            this.toolStripItemPostionTextBox.ToolTipText = "Gegenwärtige Position";
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 25);
            // 
            // toolStripButton_MoveNextItem
            // 
            this.toolStripButton_MoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton_MoveNextItem.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton_MoveNextItem.Image")));
            this.toolStripButton_MoveNextItem.Name = "toolStripButton_MoveNextItem";
            this.toolStripButton_MoveNextItem.RightToLeftAutoMirrorImage = true;
            this.toolStripButton_MoveNextItem.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton_MoveNextItem.Text = "Nächstes Element";
            // 
            // toolStripButton_MoveLastItem
            // 
            this.toolStripButton_MoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripButton_MoveLastItem.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton_MoveLastItem.Image")));
            this.toolStripButton_MoveLastItem.Name = "toolStripButton_MoveLastItem";
            this.toolStripButton_MoveLastItem.RightToLeftAutoMirrorImage = true;
            this.toolStripButton_MoveLastItem.Size = new System.Drawing.Size(23, 22);
            this.toolStripButton_MoveLastItem.Text = "Letztes Element";
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            this.toolStripSeparator3.Size = new System.Drawing.Size(6, 25);
            // 
            // uiCtrl_Veriables_Table
            // 
            this.uiCtrl_Veriables_Table.AutoGenerateColumns = false;
            this.uiCtrl_Veriables_Table.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.uiCtrl_Veriables_Table.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.name,
            this.valueDataGridViewTextBoxColumn,
            this.unitDataGridViewTextBoxColumn,
            this.formatDataGridViewTextBoxColumn,
            this.result});
            this.uiCtrl_Veriables_Table.DataSource = this.psiValueListBindingSource;
            this.uiCtrl_Veriables_Table.Dock = System.Windows.Forms.DockStyle.Fill;
            this.uiCtrl_Veriables_Table.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.uiCtrl_Veriables_Table.Location = new System.Drawing.Point(0, 25);
            this.uiCtrl_Veriables_Table.Name = "uiCtrl_Veriables_Table";
            this.uiCtrl_Veriables_Table.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None;
            this.uiCtrl_Veriables_Table.Size = new System.Drawing.Size(520, 175);
            this.uiCtrl_Veriables_Table.TabIndex = 3;
            // 
            // name
            // 
            this.name.DataPropertyName = "Name";
            this.name.HeaderText = "Name";
            this.name.Name = "name";
            this.name.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.name.Width = 120;
            // 
            // valueDataGridViewTextBoxColumn
            // 
            this.valueDataGridViewTextBoxColumn.DataPropertyName = "Value";
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.White;
            this.valueDataGridViewTextBoxColumn.DefaultCellStyle = dataGridViewCellStyle1;
            this.valueDataGridViewTextBoxColumn.FillWeight = 70F;
            this.valueDataGridViewTextBoxColumn.HeaderText = "Wert";
            this.valueDataGridViewTextBoxColumn.Name = "valueDataGridViewTextBoxColumn";
            this.valueDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.valueDataGridViewTextBoxColumn.Width = 90;
            // 
            // unitDataGridViewTextBoxColumn
            // 
            this.unitDataGridViewTextBoxColumn.DataPropertyName = "Unit";
            dataGridViewCellStyle2.BackColor = System.Drawing.Color.White;
            this.unitDataGridViewTextBoxColumn.DefaultCellStyle = dataGridViewCellStyle2;
            this.unitDataGridViewTextBoxColumn.FillWeight = 70F;
            this.unitDataGridViewTextBoxColumn.HeaderText = "Einheit";
            this.unitDataGridViewTextBoxColumn.Name = "unitDataGridViewTextBoxColumn";
            this.unitDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.unitDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.unitDataGridViewTextBoxColumn.Width = 90;
            // 
            // formatDataGridViewTextBoxColumn
            // 
            this.formatDataGridViewTextBoxColumn.DataPropertyName = "Format";
            dataGridViewCellStyle3.BackColor = System.Drawing.Color.White;
            this.formatDataGridViewTextBoxColumn.DefaultCellStyle = dataGridViewCellStyle3;
            this.formatDataGridViewTextBoxColumn.FillWeight = 60F;
            this.formatDataGridViewTextBoxColumn.HeaderText = "Format";
            this.formatDataGridViewTextBoxColumn.Name = "formatDataGridViewTextBoxColumn";
            this.formatDataGridViewTextBoxColumn.Width = 60;
            // 
            // result
            // 
            this.result.DataPropertyName = "Result";
            dataGridViewCellStyle4.BackColor = System.Drawing.Color.White;
            this.result.DefaultCellStyle = dataGridViewCellStyle4;
            this.result.FillWeight = 70F;
            this.result.HeaderText = "Ergebnis";
            this.result.Name = "result";
            this.result.ReadOnly = true;
            this.result.Width = 90;
            // 
            // ChiPsiValueTableCrtl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.uiCtrl_Veriables_Table);
            this.Controls.Add(this.psiValueListbindingNavigator);
            this.Name = "ChiPsiValueTableCrtl";
            this.Size = new System.Drawing.Size(520, 200);
            ((System.ComponentModel.ISupportInitialize)(this.psiValueListBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.psiValueListbindingNavigator)).EndInit();
            this.psiValueListbindingNavigator.ResumeLayout(false);
            this.psiValueListbindingNavigator.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uiCtrl_Veriables_Table)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

		}
	}
}
