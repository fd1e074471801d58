namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements;
    
    
    /// <summary>
    /// Provides the capability to count Walls.
    /// </summary>
    public interface IBaseWallCollection {
        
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
        /// Copies the walls into the array, starting at arrayIndex.
        /// </summary>
        void CopyTo(BaseWall[] array, int arrayIndex);
        IBaseWallEnumerator GetEnumerator();
    }
}
