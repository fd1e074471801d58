namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements.Wall;
    
    
    /// <summary>
    /// Provides the capability to count WallSegments.
    /// </summary>
    public interface IWallSegmentList : IWallSegmentCollection {
        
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
        /// Returns the WallSegment entry at the specified index.
        /// </summary>
        WallSegment this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new segment.
        /// </summary>
        int Add(WallSegment value);
        void Clear();
        
        /// <summary>
        /// Determines whether the WallSegment contains the WallSegment
        /// </summary>
        /// <param name="value">The WallSegment object</param>
        /// <returns>True, if contained in list</returns>
        bool Contains(WallSegment value);
        
        /// <summary>
        /// Determines the index of the WallSegment object
        /// </summary>
        /// <param name="value">A WallSegment object</param>
        /// <returns>Index of WallSegment</returns>
        int IndexOf(WallSegment value);
        void Insert(int index, WallSegment value);
        void Remove(WallSegment value);
        
        /// <summary>
        /// Removes the WallSegment with a certain index
        /// </summary>
        /// <param name="index">Index of WallSegment in the list</param>
        void RemoveAt(int index);
    }
}
