namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Materials;
    
    
    /// <summary>
    /// Provides the capability to count AECMaterialCategory.
    /// </summary>
    public interface IAECMaterialCategoryCollection {
        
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
        /// Copies the categories into the array, starting at arrayIndex.
        /// </summary>
        void CopyTo(AECMaterialCategory[] array, int arrayIndex);
        /// <summary>
        /// AECMaterialSelector walks categories through this enumerator and disposes it only if it
        /// implements IDisposable.
        /// </summary>
        IAECMaterialCategoryEnumerator GetEnumerator();
    }
}
