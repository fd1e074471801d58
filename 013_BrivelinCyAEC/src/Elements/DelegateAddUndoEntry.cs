namespace Brivelin.CyAEC.Elements {
    using Brivelin.CyCore.UndoRedo;
    
    
    /// <summary>
    /// Represents the method that will handle AddUndoEntry events.
    /// </summary>
    public delegate void DelegateAddUndoEntry(UndoMode undoMode, UndoManager.UndoType undoType);
}
