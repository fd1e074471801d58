namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Model;
    
    
    /// <summary>
    /// Provides the capability to count Estates.
    /// </summary>
    public interface IEstateCollection {
        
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
        /// Copies the estates into the array, starting at arrayIndex.
        /// </summary>
        void CopyTo(BEstate[] array, int arrayIndex);
        IEstateEnumerator GetEnumerator();
    }
}
