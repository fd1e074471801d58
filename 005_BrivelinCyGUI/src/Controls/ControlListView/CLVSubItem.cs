using System.Windows.Forms;

namespace Brivelin.CyGUI.Controls.ControlListView
{
    /// <summary>
    /// One cell of a control list view row: a text, a check state (shown where the column has
    /// check boxes) or an embedded control that fills the cell.
    /// </summary>
    public class CLVSubItem
    {
        private string text = string.Empty;
        private bool isChecked;
        private Control control;
        private CLVItem item;

        /// <summary>
        /// Raised when the text, the check state or the control of this cell changes.
        /// </summary>
        public event ChangedEventHandler ChangedEvent;

        public CLVSubItem()
        {
        }

        public string Text
        {
            get { return text; }
            set
            {
                if (text == value)
                {
                    return;
                }
                text = value;
                OnChanged();
            }
        }

        public bool Checked
        {
            get { return isChecked; }
            set
            {
                if (isChecked == value)
                {
                    return;
                }
                isChecked = value;
                OnChanged();
            }
        }

        /// <summary>
        /// The control shown in the cell; the list view places and sizes it.
        /// </summary>
        public Control Control
        {
            get { return control; }
            set
            {
                if (control == value)
                {
                    return;
                }
                Control old = control;
                control = value;
                if (item != null && item.ListView != null)
                {
                    item.ListView.ReplaceEmbeddedControl(old, control);
                }
                OnChanged();
            }
        }

        internal CLVItem Item
        {
            get { return item; }
            set { item = value; }
        }

        private void OnChanged()
        {
            ChangedEventArgs e = new ChangedEventArgs(ChangedType.SubItemChanged, item, this, null);
            if (ChangedEvent != null)
            {
                ChangedEvent(this, e);
            }
            if (item != null && item.ListView != null)
            {
                item.ListView.OnChanged(e);
            }
        }
    }
}
