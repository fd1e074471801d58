// Stand-in for Infragistics.Win.UltraWinListView: a Windows Forms list view in details view showing the items'
// values, their sub-item values in the sub-item columns, and the groups; only the members the callers use.
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinListView
{
    public enum UltraListViewStyle { List, Details, Icons, LargeIcons, Tiles, Thumbnails }

    public class UltraListViewSubItem
    {
        public UltraListViewSubItem(object value, Appearance appearance) { Value = value; Appearance = appearance ?? new Appearance(); }
        /// <summary>
        /// Setting a sub-item's value doesn't redraw the list here, since the sub-item has no owner
        /// to sync, whereas Infragistics shows the new value.
        /// </summary>
        public object Value { get; set; }
        public Appearance Appearance { get; set; }
    }

    public class UltraListViewGroup
    {
        public string Key { get; set; }
    }

    public class UltraListViewItem
    {
        public UltraListViewItem(object value, UltraListViewSubItem[] subItems, Appearance appearance)
        {
            Value = value;
            SubItems = subItems ?? new UltraListViewSubItem[0];
            Appearance = appearance ?? new Appearance();
        }
        internal UltraListView Owner;
        private object value;
        private UltraListViewGroup group;
        public object Value { get { return value; } set { this.value = value; Owner?.Sync(); } }
        public UltraListViewSubItem[] SubItems { get; }
        /// <summary>
        /// Item and sub-item appearances are stored but never drawn in this stub, unlike
        /// Infragistics, which renders them.
        /// </summary>
        public Appearance Appearance { get; set; }
        public UltraListViewGroup Group { get { return group; } set { group = value; Owner?.Sync(); } }
    }

    public class UltraListViewMainColumn
    {
        public string Text { get; set; }
        public int Width { get; set; } = 100;
    }

    public class UltraListViewSubItemColumn : UltraListViewMainColumn
    {
        public UltraListViewSubItemColumn(string key) { Key = key; Text = key; }
        public string Key { get; set; }
    }

    public class UltraListViewDetailsSettings
    {
        public Size ImageSize { get; set; }
    }

    /// <summary>A list whose changes redraw the owning list view.</summary>
    public class UltraListViewList<T> : List<T>
    {
        private readonly UltraListView owner;
        internal UltraListViewList(UltraListView owner) { this.owner = owner; }
        public new int Add(T item) { base.Add(item); owner.Sync(); return Count - 1; }
        public new void AddRange(IEnumerable<T> items) { base.AddRange(items); owner.Sync(); }
    }

    public class UltraListView : ListView
    {
        public UltraListView()
        {
            Items = new UltraListViewList<UltraListViewItem>(this);
            SubItemColumns = new UltraListViewList<UltraListViewSubItemColumn>(this);
            Groups = new UltraListViewList<UltraListViewGroup>(this);
            base.View = System.Windows.Forms.View.Details;
        }
        public new UltraListViewList<UltraListViewItem> Items { get; }
        public UltraListViewList<UltraListViewSubItemColumn> SubItemColumns { get; }
        public new UltraListViewList<UltraListViewGroup> Groups { get; }
        public UltraListViewMainColumn MainColumn { get; } = new UltraListViewMainColumn();
        public UltraListViewDetailsSettings ViewSettingsDetails { get; } = new UltraListViewDetailsSettings();
        private UltraListViewStyle view = UltraListViewStyle.Details;
        public new UltraListViewStyle View
        {
            get { return view; }
            // Every style other than Details falls back to the plain Windows Forms list view here,
            // while Infragistics draws its own icon, tile and thumbnail views.
            set { view = value; base.View = value == UltraListViewStyle.Details ? System.Windows.Forms.View.Details : System.Windows.Forms.View.List; }
        }

        /// <summary>Shows the columns, groups and items as they are now.</summary>
        internal void Sync()
        {
            BeginUpdate();
            base.Items.Clear();
            base.Groups.Clear();
            Columns.Clear();
            Columns.Add(MainColumn.Text, MainColumn.Width);
            foreach (var column in SubItemColumns) Columns.Add(column.Key, column.Text, column.Width);
            var groups = new Dictionary<UltraListViewGroup, ListViewGroup>();
            foreach (var group in Groups) base.Groups.Add(groups[group] = new ListViewGroup(group.Key, group.Key));
            foreach (var item in Items)
            {
                item.Owner = this;
                var row = new ListViewItem(System.Convert.ToString(item.Value));
                foreach (var sub in item.SubItems) row.SubItems.Add(System.Convert.ToString(sub?.Value));
                ListViewGroup shown;
                if (item.Group != null && groups.TryGetValue(item.Group, out shown)) row.Group = shown;
                base.Items.Add(row);
            }
            EndUpdate();
        }
    }
}
