namespace Brivelin.CyCatalog.Addresses
{
    /// <summary>
    /// Keys of the address search form's drop-down buttons (each its own name; the table is in no
    /// file) and the separator between the checked entries an editor shows, two characters long as
    /// CheckStringBuilder cuts it.
    /// </summary>
    internal static class AddressSearchValues
    {
        internal const string FederalStateSearchTree = "FederalStateSearchTree";
        internal const string BusinessSearchTree = "BusinessSearchTree";
        internal const string CategoriesSearchTree = "CategoriesSearchTree";
        internal const string TreeSeperator = "; ";
    }
}
