namespace Brivelin.CyGUI.Controls.ControlListView
{
    /// <summary>
    /// One row of a control list view; its sub items fill the columns left to right.
    /// </summary>
    public class CLVItem
    {
        private ControlListView listView;
        private CLVSubItemCollection subItems;
        private object tag;

        public CLVItem(ControlListView listView)
        {
            this.listView = listView;
            subItems = new CLVSubItemCollection(this);
        }

        public CLVSubItemCollection SubItems
        {
            get { return subItems; }
        }

        public ControlListView ListView
        {
            get { return listView; }
            internal set { listView = value; }
        }

        public object Tag
        {
            get { return tag; }
            set { tag = value; }
        }
    }
}
