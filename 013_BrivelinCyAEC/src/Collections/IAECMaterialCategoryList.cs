namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Materials;
    
    
    /// <summary>
    /// Provides enhanced Collection methods, including events for AECMaterialCategory
    /// </summary>
    public interface IAECMaterialCategoryList : IAECMaterialCategoryCollection {
        
        /// <summary>
        /// Returns whether this instance uses a fixed size.
        /// </summary>
        bool IsFixedSize {
            get;
        }
        
        /// <summary>
        /// Returns whether this instance is read-only.
        /// </summary>
        bool IsReadOnly {
            get;
        }
        
        /// <summary>
        /// Returns the List entry at the specified index.
        /// </summary>
        AECMaterialCategory this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new category.
        /// </summary>
        int Add(AECMaterialCategory value);
        void Clear();
        
        /// <summary>
        /// Determines whether the AECElements contains a AECMaterialCategory object
        /// </summary>
        /// <param name="value">An AECMaterialCategory object</param>
        /// <returns>True if found</returns>
        bool Contains(AECMaterialCategory value);
        
        /// <summary>
        /// Determines whether the index of an AECMaterialCategory object
        /// </summary>
        /// <param name="value">An AECMaterialCategory object</param>
        /// <returns>Index of value</returns>
        int IndexOf(AECMaterialCategory value);
        void Insert(int index, AECMaterialCategory value);
        void Remove(AECMaterialCategory value);
        void RemoveAt(int index);
    }
}
