namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Model;
    
    
    /// <summary>
    /// Provides enhanced Collection methods, including events for BBuilding
    /// </summary>
    public interface IBuildingList : IBuildingCollection {
        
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
        /// Returns the BuildingList entry at the specified index.
        /// </summary>
        BBuilding this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new building.
        /// </summary>
        int Add(BBuilding value);
        void Clear();
        
        /// <summary>
        /// Determines whether the BuildingList contains the Building
        /// </summary>
        /// <param name="value">The Building object</param>
        /// <returns>True, if contained in list</returns>
        bool Contains(BBuilding value);
        
        /// <summary>
        /// Determines the index of the Building object
        /// </summary>
        /// <param name="value">A Building object</param>
        /// <returns>Index of Building</returns>
        int IndexOf(BBuilding value);
        void Insert(int index, BBuilding value);
        void Remove(BBuilding value);
        void RemoveAt(int index);
    }
}
