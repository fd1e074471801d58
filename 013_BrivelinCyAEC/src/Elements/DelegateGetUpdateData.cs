namespace Brivelin.CyAEC.Elements {
    
    
    /// <summary>
    /// Represents the method that returns the update data.
    /// </summary>
    public delegate object DelegateGetUpdateData(TreeMutationReason reason);
}
