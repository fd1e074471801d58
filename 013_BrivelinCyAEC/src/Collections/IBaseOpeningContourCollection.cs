namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements;
    
    
    /// <summary>
    /// Provides the capability to count OpeningContour List.
    /// </summary>
    public interface IBaseOpeningContourCollection {
        
        /// <summary>
        /// Gets the number of valid entries in the list
        /// </summary>
        int Count {
            get;
        }
        
        /// <summary>
        /// Returns whether this instance is synchronized (thread-safe)
        /// </summary>
        bool IsSynchronized {
            get;
        }
        
        /// <summary>
        /// Gets an Object to use to synchronize access to this instance.
        /// </summary>
        object SyncRoot {
            get;
        }
        /// <summary>
        /// Copies the contours into the array, starting at arrayIndex.
        /// </summary>
        void CopyTo(BaseOpeningContour[] array, int arrayIndex);
        IBaseOpeningContourEnumerator GetEnumerator();
    }
}
