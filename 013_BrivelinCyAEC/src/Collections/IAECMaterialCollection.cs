namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Materials;
    
    
    /// <summary>
    /// Provides the capability to count Materiallists.
    /// </summary>
    public interface IAECMaterialCollection {
        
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
        /// Takes IAECMaterial; the selector casts each entry to AECMaterial.
        /// </summary>
        void CopyTo(IAECMaterial[] array, int arrayIndex);
        /// <summary>
        /// The selector's AddCategoryNodes uses this to list materials and casts Current to
        /// AECMaterial.
        /// </summary>
        IAECMaterialEnumerator GetEnumerator();
    }
}
