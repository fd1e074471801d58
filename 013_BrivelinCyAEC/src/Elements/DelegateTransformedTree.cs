namespace Brivelin.CyAEC.Elements {
    
    
    /// <summary>
    /// Represents the method that will handle a transformed tree.
    /// </summary>
    public delegate void DelegateTransformedTree();
}
