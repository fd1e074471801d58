namespace Brivelin.CyCatalog
{
    /// <summary>
    /// A product category of the search form's category tree: its key, the key of its parent
    /// category and the text shown.
    /// </summary>
    public class TreeCategoryItem
    {
        private string _key = string.Empty;
        private string _parentKey = string.Empty;
        private string _displayText = string.Empty;

        public string Key
        {
            get { return _key; }
            set { _key = value; }
        }

        public string ParentKey
        {
            get { return _parentKey; }
            set { _parentKey = value; }
        }

        public string DisplayText
        {
            get { return _displayText; }
            set { _displayText = value; }
        }
    }
}
