namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements.Terrain;
    
    
    /// <summary>
    /// Provides the capability to count TerrainShaper classes.
    /// </summary>
    public interface IBaseTerrainShaperCollection {
        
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
        /// Copies the shapers into the array, starting at arrayIndex.
        /// </summary>
        void CopyTo(BaseTerrainShaper[] array, int arrayIndex);
        IBaseTerrainShaperEnumerator GetEnumerator();
    }
}
