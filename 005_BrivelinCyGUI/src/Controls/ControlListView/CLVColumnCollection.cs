using System.Collections;

namespace Brivelin.CyGUI.Controls.ControlListView
{
    /// <summary>
    /// The columns of a control list view, left to right.
    /// </summary>
    public class CLVColumnCollection : CollectionBase
    {
        private ControlListView owner;

        internal CLVColumnCollection(ControlListView owner)
        {
            this.owner = owner;
        }

        public CLVColumn this[int index]
        {
            get { return (CLVColumn)List[index]; }
        }

        public int Add(CLVColumn column)
        {
            return List.Add(column);
        }

        public void AddRange(CLVColumn[] columns)
        {
            foreach (CLVColumn column in columns)
            {
                Add(column);
            }
        }

        public int IndexOf(CLVColumn column)
        {
            return List.IndexOf(column);
        }

        protected override void OnInsertComplete(int index, object value)
        {
            ((CLVColumn)value).ListView = owner;
            owner.OnChanged(new ChangedEventArgs(ChangedType.ColumnCollectionChanged, null, null, (CLVColumn)value));
        }

        protected override void OnRemoveComplete(int index, object value)
        {
            ((CLVColumn)value).ListView = null;
            owner.OnChanged(new ChangedEventArgs(ChangedType.ColumnCollectionChanged, null, null, (CLVColumn)value));
        }

        protected override void OnClearComplete()
        {
            owner.OnChanged(new ChangedEventArgs(ChangedType.ColumnCollectionChanged, null, null, null));
        }
    }
}
