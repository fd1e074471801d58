/*
 * Shows a UValueList in an editable grid with a BindingNavigator. Both are bound to one
 * BindingSource, so moving, adding and deleting rows in the navigator act on the same list the
 * grid shows. Because AutoGenerateColumns is off, the grid has five fixed text columns, each bound
 * by its DataPropertyName. The list passed to the constructor is attached to the BindingSource
 * only in the Load handler.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
namespace Brivelin.PlugIns.PsiTherm3D.ChiValue
{
    public class FormChiValueTest : Form
    {
        private UValueList uValues;
        private IContainer components;
        private BindingNavigator bindingNavigator1;
        private ToolStripButton bindingNavigatorAddNewItem;
        private ToolStripLabel bindingNavigatorCountItem;
        private ToolStripButton bindingNavigatorDeleteItem;
        private ToolStripButton bindingNavigatorMoveFirstItem;
        private ToolStripButton bindingNavigatorMovePreviousItem;
        private ToolStripSeparator bindingNavigatorSeparator;
        private ToolStripTextBox bindingNavigatorPositionItem;
        private ToolStripSeparator bindingNavigatorSeparator1;
        private ToolStripButton bindingNavigatorMoveNext;
        private ToolStripButton bindingNavigatorMoveLast;
        private ToolStripSeparator bindingNavigatorSeparator2;
        private BindingSource uValueListBindingSource;
        private DataGridView dGV;
        private DataGridViewTextBoxColumn uBezDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn uWertDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn uLaengenDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn uFaktorenDataGridViewTextBoxColumn;
        private DataGridViewTextBoxColumn uSummenDataGridViewTextBoxColumn;

        #region c'tors
        public FormChiValueTest()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Stores the list before InitializeComponent; nothing binds it until Load. The
        /// parameterless constructor leaves uValues null.
        /// </summary>
        public FormChiValueTest(UValueList liste)
        {
            this.uValues = liste;

            InitializeComponent();
        }
        #endregion

        #region Eventhandler Form
        private void FormChiValueTest_Load(object sender, EventArgs e)
        {
            // Binds here rather than in the constructor, so the grid and navigator receive their
            // rows when the form loads, before it is first shown.
            this.uValueListBindingSource.DataSource = this.uValues;
        } 
        #endregion

        #region Imperlemetation
        /// <summary>
        /// Cleans up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components is the container the BindingNavigator and BindingSource were created with
            // in InitializeComponent, so disposing it releases both.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormChiValueTest));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle5 = new System.Windows.Forms.DataGridViewCellStyle();
            this.bindingNavigator1 = new System.Windows.Forms.BindingNavigator(this.components);
            this.bindingNavigatorMoveFirstItem = new System.Windows.Forms.ToolStripButton();
            this.bindingNavigatorMovePreviousItem = new System.Windows.Forms.ToolStripButton();
            this.bindingNavigatorSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.bindingNavigatorPositionItem = new System.Windows.Forms.ToolStripTextBox();
            this.bindingNavigatorCountItem = new System.Windows.Forms.ToolStripLabel();
            this.bindingNavigatorSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.bindingNavigatorMoveNext = new System.Windows.Forms.ToolStripButton();
            this.bindingNavigatorMoveLast = new System.Windows.Forms.ToolStripButton();
            this.bindingNavigatorSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.bindingNavigatorAddNewItem = new System.Windows.Forms.ToolStripButton();
            this.bindingNavigatorDeleteItem = new System.Windows.Forms.ToolStripButton();
            this.uValueListBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.dGV = new System.Windows.Forms.DataGridView();
            this.uBezDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.uWertDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.uLaengenDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.uFaktorenDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.uSummenDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.bindingNavigator1)).BeginInit();
            this.bindingNavigator1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uValueListBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dGV)).BeginInit();
            this.SuspendLayout();
            // 
            // bindingNavigator1
            // 
            this.bindingNavigator1.AddNewItem = this.bindingNavigatorAddNewItem;
            this.bindingNavigator1.BindingSource = this.uValueListBindingSource;
            this.bindingNavigator1.CountItem = this.bindingNavigatorCountItem;
            this.bindingNavigator1.DeleteItem = this.bindingNavigatorDeleteItem;
            this.bindingNavigator1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.bindingNavigatorMoveFirstItem,
            this.bindingNavigatorMovePreviousItem,
            this.bindingNavigatorSeparator,
            this.bindingNavigatorPositionItem,
            this.bindingNavigatorCountItem,
            this.bindingNavigatorSeparator1,
            this.bindingNavigatorMoveNext,
            this.bindingNavigatorMoveLast,
            this.bindingNavigatorSeparator2,
            this.bindingNavigatorAddNewItem,
            this.bindingNavigatorDeleteItem});
            this.bindingNavigator1.Location = new System.Drawing.Point(0, 0);
            this.bindingNavigator1.MoveFirstItem = this.bindingNavigatorMoveFirstItem;
            this.bindingNavigator1.MoveLastItem = this.bindingNavigatorMoveLast;
            this.bindingNavigator1.MoveNextItem = this.bindingNavigatorMoveNext;
            this.bindingNavigator1.MovePreviousItem = this.bindingNavigatorMovePreviousItem;
            this.bindingNavigator1.Name = global::A.CLL.L(53556);
            this.bindingNavigator1.PositionItem = this.bindingNavigatorPositionItem;
            this.bindingNavigator1.Size = new System.Drawing.Size(644, 25);
            this.bindingNavigator1.TabIndex = 0;
            this.bindingNavigator1.Text = global::A.CLL.L(53556);
            // 
            // bindingNavigatorMoveFirstItem
            // 
            this.bindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.bindingNavigatorMoveFirstItem.Image = ((System.Drawing.Image)(resources.GetObject(global::A.CLL.L(53998))));
            this.bindingNavigatorMoveFirstItem.Name = global::A.CLL.L(54069);
            this.bindingNavigatorMoveFirstItem.RightToLeftAutoMirrorImage = true;
            this.bindingNavigatorMoveFirstItem.Size = new System.Drawing.Size(23, 22);
            this.bindingNavigatorMoveFirstItem.Text = global::A.CLL.L(54128);
            // 
            // bindingNavigatorMovePreviousItem
            // 
            this.bindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.bindingNavigatorMovePreviousItem.Image = ((System.Drawing.Image)(resources.GetObject(global::A.CLL.L(54163))));
            this.bindingNavigatorMovePreviousItem.Name = global::A.CLL.L(54240);
            this.bindingNavigatorMovePreviousItem.RightToLeftAutoMirrorImage = true;
            this.bindingNavigatorMovePreviousItem.Size = new System.Drawing.Size(23, 22);
            this.bindingNavigatorMovePreviousItem.Text = global::A.CLL.L(54305);
            // 
            // bindingNavigatorSeparator
            // 
            this.bindingNavigatorSeparator.Name = global::A.CLL.L(54348);
            this.bindingNavigatorSeparator.Size = new System.Drawing.Size(6, 25);
            // 
            // bindingNavigatorPositionItem
            // 
            this.bindingNavigatorPositionItem.AccessibleName = global::A.CLL.L(54399);
            this.bindingNavigatorPositionItem.AutoSize = false;
            this.bindingNavigatorPositionItem.Name = global::A.CLL.L(54416);
            this.bindingNavigatorPositionItem.Size = new System.Drawing.Size(50, 23);
            this.bindingNavigatorPositionItem.Text = global::A.CLL.L(54473);
            this.bindingNavigatorPositionItem.ToolTipText = global::A.CLL.L(54476);
            // 
            // bindingNavigatorCountItem
            // 
            this.bindingNavigatorCountItem.Name = global::A.CLL.L(53738);
            this.bindingNavigatorCountItem.Size = new System.Drawing.Size(44, 22);
            this.bindingNavigatorCountItem.Text = global::A.CLL.L(53789);
            this.bindingNavigatorCountItem.ToolTipText = global::A.CLL.L(53804);
            // 
            // bindingNavigatorSeparator1
            // 
            this.bindingNavigatorSeparator1.Name = global::A.CLL.L(54348);
            this.bindingNavigatorSeparator1.Size = new System.Drawing.Size(6, 25);
            // 
            // bindingNavigatorMoveNext
            // 
            this.bindingNavigatorMoveNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.bindingNavigatorMoveNext.Image = ((System.Drawing.Image)(resources.GetObject(global::A.CLL.L(54564))));
            this.bindingNavigatorMoveNext.Name = global::A.CLL.L(54633);
            this.bindingNavigatorMoveNext.RightToLeftAutoMirrorImage = true;
            this.bindingNavigatorMoveNext.Size = new System.Drawing.Size(23, 22);
            this.bindingNavigatorMoveNext.Text = global::A.CLL.L(54690);
            // 
            // bindingNavigatorMoveLast
            // 
            this.bindingNavigatorMoveLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.bindingNavigatorMoveLast.Image = ((System.Drawing.Image)(resources.GetObject(global::A.CLL.L(54729))));
            this.bindingNavigatorMoveLast.Name = global::A.CLL.L(54798);
            this.bindingNavigatorMoveLast.RightToLeftAutoMirrorImage = true;
            this.bindingNavigatorMoveLast.Size = new System.Drawing.Size(23, 22);
            this.bindingNavigatorMoveLast.Text = global::A.CLL.L(54855);
            // 
            // bindingNavigatorSeparator2
            // 
            this.bindingNavigatorSeparator2.Name = global::A.CLL.L(54348);
            this.bindingNavigatorSeparator2.Size = new System.Drawing.Size(6, 25);
            // 
            // bindingNavigatorAddNewItem
            // 
            this.bindingNavigatorAddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.bindingNavigatorAddNewItem.Image = ((System.Drawing.Image)(resources.GetObject(global::A.CLL.L(53591))));
            this.bindingNavigatorAddNewItem.Name = global::A.CLL.L(53656);
            this.bindingNavigatorAddNewItem.RightToLeftAutoMirrorImage = true;
            this.bindingNavigatorAddNewItem.Size = new System.Drawing.Size(23, 22);
            this.bindingNavigatorAddNewItem.Text = global::A.CLL.L(53709);
            // 
            // bindingNavigatorDeleteItem
            // 
            this.bindingNavigatorDeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.bindingNavigatorDeleteItem.Image = ((System.Drawing.Image)(resources.GetObject(global::A.CLL.L(53865))));
            this.bindingNavigatorDeleteItem.Name = global::A.CLL.L(53930);
            this.bindingNavigatorDeleteItem.RightToLeftAutoMirrorImage = true;
            this.bindingNavigatorDeleteItem.Size = new System.Drawing.Size(23, 22);
            this.bindingNavigatorDeleteItem.Text = global::A.CLL.L(53983);
            // 
            // dGV
            // 
            this.dGV.AutoGenerateColumns = false;
            this.dGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dGV.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.uBezDataGridViewTextBoxColumn,
            this.uWertDataGridViewTextBoxColumn,
            this.uLaengenDataGridViewTextBoxColumn,
            this.uFaktorenDataGridViewTextBoxColumn,
            this.uSummenDataGridViewTextBoxColumn});
            this.dGV.DataSource = this.uValueListBindingSource;
            this.dGV.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dGV.Location = new System.Drawing.Point(0, 25);
            this.dGV.Name = global::A.CLL.L(55263);
            this.dGV.Size = new System.Drawing.Size(644, 408);
            this.dGV.TabIndex = 4;
            // 
            // uBezDataGridViewTextBoxColumn
            // 
            this.uBezDataGridViewTextBoxColumn.DataPropertyName = global::A.CLL.L(18654);
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.White;
            this.uBezDataGridViewTextBoxColumn.DefaultCellStyle = dataGridViewCellStyle1;
            this.uBezDataGridViewTextBoxColumn.FillWeight = 80F;
            this.uBezDataGridViewTextBoxColumn.HeaderText = global::A.CLL.L(54976);
            this.uBezDataGridViewTextBoxColumn.Name = global::A.CLL.L(55302);
            this.uBezDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.uBezDataGridViewTextBoxColumn.Width = 120;
            // 
            // uWertDataGridViewTextBoxColumn
            // 
            this.uWertDataGridViewTextBoxColumn.DataPropertyName = global::A.CLL.L(56130);
            dataGridViewCellStyle2.BackColor = System.Drawing.Color.White;
            this.uWertDataGridViewTextBoxColumn.DefaultCellStyle = dataGridViewCellStyle2;
            this.uWertDataGridViewTextBoxColumn.FillWeight = 90F;
            this.uWertDataGridViewTextBoxColumn.HeaderText = global::A.CLL.L(55335);
            this.uWertDataGridViewTextBoxColumn.Name = global::A.CLL.L(55358);
            this.uWertDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.uWertDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.uWertDataGridViewTextBoxColumn.Width = 90;
            // 
            // uLaengenDataGridViewTextBoxColumn
            // 
            this.uLaengenDataGridViewTextBoxColumn.DataPropertyName = global::A.CLL.L(18530);
            dataGridViewCellStyle3.BackColor = System.Drawing.Color.White;
            this.uLaengenDataGridViewTextBoxColumn.DefaultCellStyle = dataGridViewCellStyle3;
            this.uLaengenDataGridViewTextBoxColumn.FillWeight = 90F;
            this.uLaengenDataGridViewTextBoxColumn.HeaderText = global::A.CLL.L(55402);
            this.uLaengenDataGridViewTextBoxColumn.Name = global::A.CLL.L(55419);
            this.uLaengenDataGridViewTextBoxColumn.Width = 90;
            // 
            // uFaktorenDataGridViewTextBoxColumn
            // 
            this.uFaktorenDataGridViewTextBoxColumn.DataPropertyName = global::A.CLL.L(56141);
            dataGridViewCellStyle4.BackColor = System.Drawing.Color.White;
            this.uFaktorenDataGridViewTextBoxColumn.DefaultCellStyle = dataGridViewCellStyle4;
            this.uFaktorenDataGridViewTextBoxColumn.FillWeight = 60F;
            this.uFaktorenDataGridViewTextBoxColumn.HeaderText = global::A.CLL.L(55155);
            this.uFaktorenDataGridViewTextBoxColumn.Name = global::A.CLL.L(55430);
            this.uFaktorenDataGridViewTextBoxColumn.Width = 60;
            // 
            // uSummenDataGridViewTextBoxColumn
            // 
            this.uSummenDataGridViewTextBoxColumn.DataPropertyName = global::A.CLL.L(56154);
            dataGridViewCellStyle5.BackColor = System.Drawing.Color.WhiteSmoke;
            this.uSummenDataGridViewTextBoxColumn.DefaultCellStyle = dataGridViewCellStyle5;
            this.uSummenDataGridViewTextBoxColumn.FillWeight = 90F;
            this.uSummenDataGridViewTextBoxColumn.HeaderText = global::A.CLL.L(55204);
            this.uSummenDataGridViewTextBoxColumn.Name = global::A.CLL.L(55445);
            this.uSummenDataGridViewTextBoxColumn.Width = 90;
            // 
            // FormChiValueTest
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(644, 433);
            this.Controls.Add(this.dGV);
            this.Controls.Add(this.bindingNavigator1);
            this.Name = global::A.CLL.L(56161);
            this.Text = global::A.CLL.L(56161);
            this.Load += new System.EventHandler(this.FormChiValueTest_Load);
            ((System.ComponentModel.ISupportInitialize)(this.bindingNavigator1)).EndInit();
            this.bindingNavigator1.ResumeLayout(false);
            this.bindingNavigator1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uValueListBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dGV)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion 
        #endregion
    }
}
