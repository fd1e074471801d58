namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Model;
    
    
    /// <summary>
    /// Provides enhanced Collection methods, including events for BEstate
    /// </summary>
    public interface IEstateList : IEstateCollection {
        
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
        /// Returns the EstateList entry at the specified index.
        /// </summary>
        BEstate this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new estate.
        /// </summary>
        int Add(BEstate value);
        void Clear();
        
        /// <summary>
        /// Determines whether the EstateList contains the BEstate
        /// </summary>
        /// <param name="value">The BEstate object</param>
        /// <returns>True, if contained in list</returns>
        bool Contains(BEstate value);
        
        /// <summary>
        /// Determines the index of the BEstate object
        /// </summary>
        /// <param name="value">A BEstate object</param>
        /// <returns>Index of BEstate</returns>
        int IndexOf(BEstate value);
        void Insert(int index, BEstate value);
        void Remove(BEstate value);
        void RemoveAt(int index);
    }
}
