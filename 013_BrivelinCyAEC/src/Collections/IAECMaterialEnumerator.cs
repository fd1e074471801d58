namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Materials;
    
    
    /// <summary>
    /// Supports simple iteration over a IAECMaterialEnumerator.
    /// </summary>
    public interface IAECMaterialEnumerator {
        
        /// <summary>
        /// Gets the current element in the Materiallist.
        /// </summary>
        IAECMaterial Current {
            // The selector casts this value directly to AECMaterial, so any other implementation
            // would throw there.
            get;
        }
        
        /// <summary>
        /// Advances the enumerator to the next element of the Materiallist.
        /// </summary>
        /// <returns>
        /// Returns false, if the enumerator is earlier positioned or after the last element.
        /// </returns>
        bool MoveNext();
        
        /// <summary>
        /// Sets the enumerator to its initial position, which is earlier the first element in the Materiallist.
        /// </summary>
        void Reset();
    }
}
