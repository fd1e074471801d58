using System.Collections;

namespace Brivelin.CyGUI.Controls.ControlListView
{
    /// <summary>
    /// The rows of a control list view, top to bottom. Reading an index outside the list gives
    /// null.
    /// </summary>
    public class CLVItemCollection : CollectionBase
    {
        private ControlListView owner;

        internal CLVItemCollection(ControlListView owner)
        {
            this.owner = owner;
        }

        public CLVItem this[int index]
        {
            get
            {
                if (index < 0 || index >= Count)
                {
                    return null;
                }
                return (CLVItem)List[index];
            }
        }

        public int Add(CLVItem item)
        {
            return List.Add(item);
        }

        public int IndexOf(CLVItem item)
        {
            return List.IndexOf(item);
        }

        protected override void OnInsertComplete(int index, object value)
        {
            CLVItem item = (CLVItem)value;
            item.ListView = owner;
            foreach (CLVSubItem subItem in item.SubItems)
            {
                owner.ReplaceEmbeddedControl(null, subItem.Control);
            }
            owner.OnChanged(new ChangedEventArgs(ChangedType.ItemCollectionChanged, item, null, null));
        }

        protected override void OnRemoveComplete(int index, object value)
        {
            CLVItem item = (CLVItem)value;
            foreach (CLVSubItem subItem in item.SubItems)
            {
                owner.ReplaceEmbeddedControl(subItem.Control, null);
            }
            owner.OnChanged(new ChangedEventArgs(ChangedType.ItemCollectionChanged, item, null, null));
        }

        protected override void OnClear()
        {
            foreach (CLVItem item in InnerList)
            {
                foreach (CLVSubItem subItem in item.SubItems)
                {
                    owner.ReplaceEmbeddedControl(subItem.Control, null);
                }
            }
        }

        protected override void OnClearComplete()
        {
            owner.OnChanged(new ChangedEventArgs(ChangedType.ItemCollectionChanged, null, null, null));
        }
    }
}
