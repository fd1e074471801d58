namespace Brivelin.PrilaZo.Attributes {
    using System;
    
    
    /// <summary>
    /// Marks a dialog data class as a data object of the editing commands, which serves both as a
    /// wizard page provider and as dialog data.
    /// </summary>
    [System.AttributeUsage(System.AttributeTargets.Class, AllowMultiple=false, Inherited=false)]
    public class EditingDataObjectAttribute : Attribute {
        
        private readonly bool wizard;
        
        private readonly bool dialog;
        
        public EditingDataObjectAttribute(bool wizard, bool dialog) {
            this.wizard = wizard;
            this.dialog = dialog;
        }
    }
}
