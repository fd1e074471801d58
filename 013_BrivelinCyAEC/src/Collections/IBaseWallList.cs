namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements;
    
    
    /// <summary>
    /// Provides enhanced Collection methods, including events for BaseWall
    /// </summary>
    public interface IBaseWallList : IBaseWallCollection {
        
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
        /// Returns the IBaseWallList entry at the specified index.
        /// </summary>
        BaseWall this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new wall.
        /// </summary>
        int Add(BaseWall value);
        void Clear();
        
        /// <summary>
        /// Determines whether the IBaseWallList contains the BaseWall
        /// </summary>
        /// <param name="value">The BaseWall object</param>
        /// <returns>True, if contained in list</returns>
        bool Contains(BaseWall value);
        
        /// <summary>
        /// Determines the index of the BaseWall object
        /// </summary>
        /// <param name="value">A BaseWall object</param>
        /// <returns>Index of BaseWall</returns>
        int IndexOf(BaseWall value);
        void Insert(int index, BaseWall value);
        void Remove(BaseWall value);
        void RemoveAt(int index);
    }
}
