namespace Brivelin.CyCatalog.ProducerCatalog
{
    /// <summary>
    /// The ids of the two roots of the architect catalog: the branches (occupation groups of the
    /// address catalog) and the products (the producer catalogs). The table is in no file; each
    /// member holds its own name.
    /// </summary>
    public static class ProducerConstants
    {
        public const string ProducerBranchId = "ProducerBranchId";
        public const string ProducerProductId = "ProducerProductId";
    }
}
