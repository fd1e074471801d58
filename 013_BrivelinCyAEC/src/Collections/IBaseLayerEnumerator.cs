namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements;
    
    
    /// <summary>
    /// Supports simple iteration over a IBaseLayerEnumerator.
    /// </summary>
    public interface IBaseLayerEnumerator {
        
        /// <summary>
        /// Gets the current element in the stack.
        /// </summary>
        BaseLayer Current {
            get;
        }
        
        /// <summary>
        /// Advances the enumerator to the next element of the stack.
        /// </summary>
        /// <returns>
        /// Returns false, if the enumerator is earlier positioned or after the last element.
        /// </returns>
        bool MoveNext();
        
        /// <summary>
        /// Sets the enumerator to its initial position, which is earlier the first element in the stack.
        /// </summary>
        void Reset();
    }
}
