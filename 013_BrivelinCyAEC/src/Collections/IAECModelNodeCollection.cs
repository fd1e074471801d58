namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Model;
    
    
    /// <summary>
    /// Provides the capability to count collections.
    /// </summary>
    public interface IAECModelNodeCollection {
        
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
        /// Copies the nodes into the array, starting at arrayIndex.
        /// </summary>
        void CopyTo(IAECModelNode[] array, int arrayIndex);
        IAECModelNodeEnumerator GetEnumerator();
    }
}
