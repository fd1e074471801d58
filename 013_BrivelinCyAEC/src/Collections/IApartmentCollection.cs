namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Model;
    
    
    /// <summary>
    /// Provides the capability to count Apartments.
    /// </summary>
    public interface IApartmentCollection {
        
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
        /// Copies the apartments into the array, starting at arrayIndex.
        /// </summary>
        void CopyTo(BApartment[] array, int arrayIndex);
        IApartmentEnumerator GetEnumerator();
    }
}
