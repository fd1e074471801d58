namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements;
    
    
    /// <summary>
    /// Provides the capability to count collections.
    /// </summary>
    public interface IAECElementCollection {
        
        /// <summary>
        /// Gets the number of valid entries in the collection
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
        /// Copies the elements into the array, starting at arrayIndex.
        /// </summary>
        void CopyTo(IAECElement[] array, int arrayIndex);
        /// <summary>
        /// Returns this collection's own enumerator type instead of the non-generic IEnumerator.
        /// </summary>
        IAECElementEnumerator GetEnumerator();
    }
}
