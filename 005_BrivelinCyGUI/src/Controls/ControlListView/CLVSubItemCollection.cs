using System.Collections;

namespace Brivelin.CyGUI.Controls.ControlListView
{
    /// <summary>
    /// The cells of a control list view row, one a column.
    /// </summary>
    public class CLVSubItemCollection : CollectionBase
    {
        private CLVItem owner;

        internal CLVSubItemCollection(CLVItem owner)
        {
            this.owner = owner;
        }

        public CLVSubItem this[int index]
        {
            get { return (CLVSubItem)List[index]; }
        }

        public int Add(CLVSubItem subItem)
        {
            return List.Add(subItem);
        }

        protected override void OnInsertComplete(int index, object value)
        {
            CLVSubItem subItem = (CLVSubItem)value;
            subItem.Item = owner;
            if (owner.ListView != null)
            {
                owner.ListView.ReplaceEmbeddedControl(null, subItem.Control);
                owner.ListView.OnChanged(new ChangedEventArgs(ChangedType.SubItemCollectionChanged, owner, subItem, null));
            }
        }

        protected override void OnRemoveComplete(int index, object value)
        {
            CLVSubItem subItem = (CLVSubItem)value;
            subItem.Item = null;
            if (owner.ListView != null)
            {
                owner.ListView.ReplaceEmbeddedControl(subItem.Control, null);
                owner.ListView.OnChanged(new ChangedEventArgs(ChangedType.SubItemCollectionChanged, owner, subItem, null));
            }
        }
    }
}
