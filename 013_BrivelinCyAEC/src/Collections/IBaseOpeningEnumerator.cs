namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements;
    
    
    /// <summary>
    /// Supports simple iteration over a IBaseOpeningEnumerator.
    /// </summary>
    public interface IBaseOpeningEnumerator {
        
        /// <summary>
        /// Gets the current element in the list.
        /// </summary>
        BaseOpening Current {
            get;
        }
        
        /// <summary>
        /// Advances the enumerator to the next element of the list.
        /// </summary>
        /// <returns>
        /// Returns false, if the enumerator is earlier positioned or after the last element.
        /// </returns>
        bool MoveNext();
        
        /// <summary>
        /// Sets the enumerator to its initial position, which is earlier the first element in the list.
        /// </summary>
        void Reset();
    }
}
