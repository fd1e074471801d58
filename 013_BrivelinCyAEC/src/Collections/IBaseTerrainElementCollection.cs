namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements.Terrain;
    
    
    /// <summary>
    /// Provides the capability to count Elements for Terrain classes.
    /// </summary>
    public interface IBaseTerrainElementCollection {
        
        /// <summary>
        /// Gets the number of valid entries in the collection
        /// </summary>
        int Count {
            get;
        }
        
        /// <summary>
        /// Returns whether this IBaseTerrainElementCollection instance is synchronized (thread-safe)
        /// </summary>
        bool IsSynchronized {
            get;
        }
        
        /// <summary>
        /// Gets an Object to use to synchronize access to this IBaseTerrainElementCollection instance.
        /// </summary>
        object SyncRoot {
            get;
        }
        /// <summary>
        /// Copies the terrain elements into the array, starting at arrayIndex.
        /// </summary>
        void CopyTo(BaseTerrainElement[] array, int arrayIndex);
        IBaseTerrainElementEnumerator GetEnumerator();
    }
}
