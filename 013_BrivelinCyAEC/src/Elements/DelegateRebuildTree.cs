namespace Brivelin.CyAEC.Elements {
    
    
    /// <summary>
    /// Represents the method that rebuilds a tree.
    /// </summary>
    public delegate void DelegateRebuildTree(AECElement sender, object data);
}
