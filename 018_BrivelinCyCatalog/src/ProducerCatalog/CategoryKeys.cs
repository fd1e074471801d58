namespace Brivelin.CyCatalog.ProducerCatalog
{
    /// <summary>
    /// The parent key of the top product categories (its own name; the table is in no file).
    /// </summary>
    public static class CategoryKeys
    {
        public const string ROOT_KEY = "ROOT_KEY";
    }
}
