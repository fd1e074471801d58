using System.ComponentModel;

namespace Brivelin.CyGUI.Controls.ControlListView
{
    /// <summary>
    /// A column of a control list view: its header text and width, and whether its cells show a
    /// check box in front of the text.
    /// </summary>
    [DesignTimeVisible(false)]
    [ToolboxItem(false)]
    public class CLVColumn : Component
    {
        private string name = string.Empty;
        private string text = string.Empty;
        private int width = 100;
        private bool checkBoxes;
        private ControlListView listView;

        public CLVColumn()
        {
        }

        [Browsable(true)]
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        [Localizable(true)]
        public string Text
        {
            get { return text; }
            set { text = value; Changed(); }
        }

        [DefaultValue(100)]
        [Localizable(true)]
        public int Width
        {
            get { return width; }
            set { width = value; Changed(); }
        }

        [DefaultValue(false)]
        public bool CheckBoxes
        {
            get { return checkBoxes; }
            set { checkBoxes = value; Changed(); }
        }

        internal ControlListView ListView
        {
            get { return listView; }
            set { listView = value; }
        }

        private void Changed()
        {
            if (listView != null)
            {
                listView.OnChanged(new ChangedEventArgs(ChangedType.ColumnChanged, null, null, this));
            }
        }
    }
}
