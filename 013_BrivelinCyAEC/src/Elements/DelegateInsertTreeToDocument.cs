namespace Brivelin.CyAEC.Elements {
    using Brivelin.CyCore;
    
    
    /// <summary>
    /// Represents the method that inserts a tree into the document.
    /// </summary>
    public delegate void DelegateInsertTreeToDocument(TreeArgs args, BFoil insertFoil);
}
