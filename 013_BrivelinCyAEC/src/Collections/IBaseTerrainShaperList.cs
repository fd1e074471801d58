namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements.Terrain;
    
    
    /// <summary>
    /// Provides enhanced Collection methods, including events for BaseTerrainShaper 
    /// </summary>
    public interface IBaseTerrainShaperList : IBaseTerrainShaperCollection {
        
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
        /// Returns the IBaseTerrainShaperList entry at the specified index.
        /// </summary>
        BaseTerrainShaper this[int index] {
            get;
            set;
        }
        
        /// <summary>
        /// Adds a TerrainShaper to the TerrainShaper List
        /// </summary>
        int Add(BaseTerrainShaper value);
        
        /// <summary>
        /// Clears the TerrainShaper List.
        /// </summary>
        void Clear();
        
        /// <summary>
        /// The Contains-Method tries to match a value in the List with the value of the parameter. 
        /// </summary>
        /// <param name="value">The TerrainShaper object to search for.</param>
        /// <returns>
        /// True if found.
        /// </returns>
        bool Contains(BaseTerrainShaper value);
        
        /// <summary>
        /// Determines the index of a TerrainShaper Element within the List
        /// 
        /// </summary>
        /// <param name="value">Object to be searched in the Element list.</param>
        /// <returns>The index of the found TerrainShaper element.</returns>
        int IndexOf(BaseTerrainShaper value);
        
        /// <summary>
        /// Inserts a TerrainShaper within the List
        /// </summary>
        /// <param name="index">Index Position of TerrainShaper in the List.</param>
        /// <param name="value">TerrainShaper object to be inserted.</param>
        void Insert(int index, BaseTerrainShaper value);
        
        /// <summary>
        /// Removes an TerrainShaper from the List
        /// </summary>
        /// <param name="value">TerrainShaper object to be removed from the List.</param>
        void Remove(BaseTerrainShaper value);
        
        /// <summary>
        /// Removes an TerrainShaper on a certain position from the Terrain Shaper List
        /// </summary>
        void RemoveAt(int index);
    }
}
