namespace Brivelin.CyAEC.Elements {
    using Brivelin.CyCore.Document;
    
    
    /// <summary>
    /// Represents the method that updates a tree.
    /// </summary>
    public delegate void DelegateUpdateTree(UndoMode undoMode, object updateData, bool reactive, bool replace, bool sendEvents);
}
