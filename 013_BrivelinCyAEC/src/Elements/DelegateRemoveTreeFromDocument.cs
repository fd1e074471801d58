namespace Brivelin.CyAEC.Elements {
    
    
    /// <summary>
    /// Represents the method that removes a tree from the document.
    /// </summary>
    public delegate void DelegateRemoveTreeFromDocument(TreeArgs args);
}
