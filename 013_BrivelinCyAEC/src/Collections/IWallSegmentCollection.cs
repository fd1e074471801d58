namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements.Wall;
    
    
    /// <summary>
    /// Provides the capability to count WallSegments.
    /// </summary>
    public interface IWallSegmentCollection {
        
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
        /// Copies the segments into the array, starting at arrayIndex.
        /// </summary>
        void CopyTo(WallSegment[] array, int arrayIndex);
        IWallSegmentEnumerator GetEnumerator();
    }
}
