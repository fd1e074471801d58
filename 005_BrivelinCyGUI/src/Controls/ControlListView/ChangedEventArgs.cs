using System;

namespace Brivelin.CyGUI.Controls.ControlListView
{
    /// <summary>
    /// Tells what of a control list view changed: the kind of change and the item, sub item or
    /// column concerned (null where the change has none).
    /// </summary>
    public class ChangedEventArgs : EventArgs
    {
        private ChangedType changedType;
        private CLVItem item;
        private CLVSubItem subItem;
        private CLVColumn column;

        public ChangedEventArgs(ChangedType changedType, CLVItem item, CLVSubItem subItem, CLVColumn column)
        {
            this.changedType = changedType;
            this.item = item;
            this.subItem = subItem;
            this.column = column;
        }

        public ChangedType ChangedType
        {
            get { return changedType; }
        }

        public CLVItem Item
        {
            get { return item; }
        }

        public CLVSubItem SubItem
        {
            get { return subItem; }
        }

        public CLVColumn Column
        {
            get { return column; }
        }
    }
}
