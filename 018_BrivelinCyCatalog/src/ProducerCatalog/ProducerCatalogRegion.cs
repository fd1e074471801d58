namespace Brivelin.CyCatalog.ProducerCatalog
{
    /// <summary>
    /// A region of the producer search's district tree: its key, the key of the region it lies in
    /// and its name.
    /// </summary>
    public class ProducerCatalogRegion
    {
        private string _key = string.Empty;
        private string _parentKey = string.Empty;
        private string _name = string.Empty;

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

        public string Name
        {
            get { return _name; }
            set { _name = value; }
        }
    }
}
