namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements;
    
    
    /// <summary>
    /// Provides the capability to count Opening List.
    /// </summary>
    public interface IBaseOpeningCollection {
        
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
        /// Copies the openings into the array, starting at arrayIndex.
        /// </summary>
        void CopyTo(BaseOpening[] array, int arrayIndex);
        IBaseOpeningEnumerator GetEnumerator();
    }
}
