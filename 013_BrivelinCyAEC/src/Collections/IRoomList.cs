namespace Brivelin.CyAEC.Collections {
    using System;
    using Brivelin.CyAEC.Model;
    
    
    /// <summary>
    /// Provides enhanced Collection methods, including events for BRoom
    /// </summary>
    public interface IRoomList : IRoomCollection {
        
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
        /// Returns the RoomList entry at the specified index.
        /// </summary>
        BRoom this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new room.
        /// </summary>
        int Add(BRoom value);
        void Clear();
        
        /// <summary>
        /// Determines whether the RoomList contains a BRoom object
        /// </summary>
        /// <param name="value">The BRoom object</param>
        /// <returns>True, if found</returns>
        bool Contains(BRoom value);
        
        /// <summary>
        /// Determines the index of a specific BRoom object
        /// </summary>
        /// <param name="value">an object</param>
        /// <returns>Index of value</returns>
        int IndexOf(BRoom value);
        void Insert(int index, BRoom value);
        void Remove(BRoom value);
        void RemoveAt(int index);
    }
}
