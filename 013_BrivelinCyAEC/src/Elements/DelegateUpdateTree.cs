namespace Brivelin.CyAEC.Elements {
    
    
    /// <summary>
    /// Represents the method that updates a tree.
    /// </summary>
    public delegate void DelegateUpdateTree(UndoMode undoMode, object updateData, bool reactive, bool replace, bool sendEvents);
}
