namespace Brivelin.CyAEC.Elements {
    
    
    /// <summary>
    /// Represents the method that returns the element to rebuild.
    /// </summary>
    public delegate object DelegateGetRebuildElement(AECElement sender, TreeMutationReason reason);
}
