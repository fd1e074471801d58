namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Model;
    
    
    /// <summary>
    /// Supports simple iteration over a IEstateEnumerator.
    /// </summary>
    public interface IEstateEnumerator {
        
        /// <summary>
        /// Gets the current element in the collection.
        /// </summary>
        BEstate Current {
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
