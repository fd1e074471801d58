namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Materials;
    
    
    /// <summary>
    /// Provides enhanced Collection methods, including events for AECMaterial
    /// </summary>
    public interface IAECMaterialList : IAECMaterialCollection {
        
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
        /// Returns the IAECMaterialList entry at the specified index.
        /// </summary>
        IAECMaterial this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new material.
        /// </summary>
        int Add(IAECMaterial value);
        void Clear();
        
        /// <summary>
        /// Determines whether the IAECMaterialList contains a IAECMaterial object
        /// </summary>
        /// <param name="value">An IAECMaterial object</param>
        /// <returns>True if found</returns>
        bool Contains(IAECMaterial value);
        
        /// <summary>
        /// Determines whether the index of an IAECMaterial object
        /// </summary>
        /// <param name="value">An IAECMaterial object</param>
        /// <returns>Index of value</returns>
        int IndexOf(IAECMaterial value);
        void Insert(int index, IAECMaterial value);
        void Remove(IAECMaterial value);
        void RemoveAt(int index);
    }
}
