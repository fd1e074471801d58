namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements;
    
    
    /// <summary>
    /// Provides enhanced Collection methods, including events for IBaseOpening
    /// </summary>
    public interface IBaseOpeningList : IBaseOpeningCollection {
        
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
        /// Returns the IBaseOpeningList entry at the specified index.
        /// </summary>
        BaseOpening this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new opening.
        /// </summary>
        int Add(BaseOpening value);
        void Clear();
        
        /// <summary>
        /// Determines whether the list contains the specified object
        /// </summary>
        /// <param name="value">The opening object</param>
        /// <returns>True if found</returns>
        bool Contains(BaseOpening value);
        
        /// <summary>
        /// Determines the index of the BaseOpening object
        /// </summary>
        /// <param name="value">Opening object</param>
        /// <returns>Index of value</returns>
        int IndexOf(BaseOpening value);
        void Insert(int index, BaseOpening value);
        void Remove(BaseOpening value);
        void RemoveAt(int index);
    }
}
