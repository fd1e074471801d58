namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements.Wall;
    
    
    /// <summary>
    /// Provides the capability to count WallFacePolys.
    /// </summary>
    public interface IWallFacePolyList : IWallFacePolyCollection {
        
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
        /// Returns the WallFacePoly entry at the specified index.
        /// </summary>
        WallFacePoly this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new polygon.
        /// </summary>
        int Add(WallFacePoly value);
        void Clear();
        
        /// <summary>
        /// Determines whether the WallFacePoly contains the specified value WallFacePoly
        /// </summary>
        /// <param name="value"> The WallFacePoly object</param>
        /// <returns>True, if found</returns>
        bool Contains(WallFacePoly value);
        
        /// <summary>
        /// Determines whether the index of the element
        /// </summary>
        /// <param name="value">The WallFacePoly object</param>
        /// <returns>Index of WallFacePoly</returns>
        int IndexOf(WallFacePoly value);
        void Insert(int index, WallFacePoly value);
        void Remove(WallFacePoly value);
        void RemoveAt(int index);
    }
}
