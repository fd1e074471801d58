using System.Windows.Forms;

namespace Brivelin.PlugIns.PsiTherm3D.ChiValue
{
    /// <summary>
    /// The editor of the U-value rows of the chi-value wizard: a table bound to the control's own
    /// list (the U-value twin of ChiPsiValueTableCrtl).
    /// </summary>
    public class ChiUValueTableCrtl : UserControl
    {
        private readonly UValueList uValueList = new UValueList();
        private readonly BindingSource uValueListBindingSource = new BindingSource();
        private readonly DataGridView table = new DataGridView();

        public ChiUValueTableCrtl()
        {
            table.Dock = DockStyle.Fill;
            table.AutoGenerateColumns = true;
            table.DataSource = uValueListBindingSource;
            Controls.Add(table);
        }

        public UValueList UList
        {
            get { return uValueList; }
        }

        /// <summary>
        /// Binds the list on first use and shows its rows as they are now.
        /// </summary>
        internal void UpdateContent()
        {
            if (uValueListBindingSource.DataSource == null)
                uValueListBindingSource.DataSource = uValueList;
            uValueListBindingSource.ResetBindings(true);
            table.Update();
        }

        /// <summary>
        /// The binding source of the table; pages recompute their sums on its CurrentItemChanged.
        /// </summary>
        public BindingSource BindingSourceOfTable
        {
            get { return uValueListBindingSource; }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                uValueListBindingSource.Dispose();
            base.Dispose(disposing);
        }
    }
}
