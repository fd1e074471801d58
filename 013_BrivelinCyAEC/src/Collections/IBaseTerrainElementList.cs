namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements.Terrain;
    
    
    /// <summary>
    /// Provides enhanced Collection methods, including events for BaseTerrainElement 
    /// </summary>
    public interface IBaseTerrainElementList : IBaseTerrainElementCollection {
        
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
        /// Returns the IBaseTerrainElementList entry at the specified index.
        /// </summary>
        BaseTerrainElement this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new element.
        /// </summary>
        int Add(BaseTerrainElement value);
        void Clear();
        
        /// <summary>
        /// Determines whether the element list contains the specific element object
        /// </summary>
        /// <param name="value">A TerrainElement object</param>
        /// <returns>True, if found</returns>
        bool Contains(BaseTerrainElement value);
        
        /// <summary>
        /// Determines the index of an TerrainElement within the List
        /// </summary>
        /// <param name="value">Object to be searched in the Element list.</param>
        /// <returns>The index of the found object the if match is successful.</returns>
        int IndexOf(BaseTerrainElement value);
        void Insert(int index, BaseTerrainElement value);
        void Remove(BaseTerrainElement value);
        void RemoveAt(int index);
    }
}
