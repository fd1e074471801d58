namespace Brivelin.CyAEC.Elements {
    
    
    /// <summary>
    /// Represents a node within the AEC structure. 
    /// </summary>
    public interface IAECTreeElement {
        
        /// <summary>
        /// Baut den Baum neu auf.
        /// </summary>
        void RebuildTree(AECElement sender, object data);
    }
}
