namespace Brivelin.CyCatalog.ProducerCatalog
{
    /// <summary>
    /// An entry of the architect catalog of the database: its id and the text the catalog tree
    /// shows for it.
    /// </summary>
    public class UpObject
    {
        private readonly string _id;
        private readonly string _preview;

        public UpObject(string id, string preview)
        {
            _id = id;
            _preview = preview;
        }

        public string ID
        {
            get { return _id; }
        }

        public string Preview
        {
            get { return _preview; }
        }
    }
}
