namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements;
    
    
    /// <summary>
    /// Provides enhanced Collection methods, including events for IBaseOpeningContour
    /// </summary>
    public interface IBaseOpeningContourList : IBaseOpeningContourCollection {
        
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
        /// Returns the IBaseOpeningContourList entry at the specified index.
        /// </summary>
        BaseOpeningContour this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new contour.
        /// </summary>
        int Add(BaseOpeningContour value);
        void Clear();
        
        /// <summary>
        /// Determines whether the IBaseOpeningContourList contains the specified object
        /// </summary>
        /// <param name="value">The opening object</param>
        /// <returns>True if found</returns>
        bool Contains(BaseOpeningContour value);
        
        /// <summary>
        /// Determines whether the index of the BaseOpeningContour object
        /// </summary>
        /// <param name="value">Opening object</param>
        /// <returns>Index of value</returns>
        int IndexOf(BaseOpeningContour value);
        void Insert(int index, BaseOpeningContour value);
        void Remove(BaseOpeningContour value);
        void RemoveAt(int index);
    }
}
