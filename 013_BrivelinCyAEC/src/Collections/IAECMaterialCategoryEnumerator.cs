namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Materials;
    
    
    /// <summary>
    /// Supports simple iteration over a IAECMaterialCategoryEnumerator.
    /// </summary>
    public interface IAECMaterialCategoryEnumerator {
        
        /// <summary>
        /// Gets the current element in the collection.
        /// </summary>
        AECMaterialCategory Current {
            get;
        }
        
        /// <summary>
        /// Advances the enumerator to the next element of the collection.
        /// </summary>
        /// <returns>
        /// Returns false, if the enumerator is earlier positioned or after the last element.
        /// </returns>
        bool MoveNext();
        
        /// <summary>
        /// Sets the enumerator to its initial position, which is earlier the first element in the collection.
        /// </summary>
        void Reset();
    }
}
