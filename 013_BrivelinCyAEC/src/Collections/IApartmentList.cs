namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Model;
    
    
    /// <summary>
    /// Provides enhanced ApartmentCollection methods.
    /// </summary>
    public interface IApartmentList : IApartmentCollection {
        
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
        /// Returns the List entry at the specified index.
        /// </summary>
        BApartment this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new apartment.
        /// </summary>
        int Add(BApartment value);
        void Clear();
        
        /// <summary>
        /// Determines whether the ApartmentList contains a BApartment object
        /// </summary>
        /// <param name="value">The BApartment object</param>
        /// <returns>True, if found</returns>
        bool Contains(BApartment value);
        
        /// <summary>
        /// Determines the index of a specific BApartment object
        /// </summary>
        /// <param name="value">an object</param>
        /// <returns>Index of value</returns>
        int IndexOf(BApartment value);
        void Insert(int index, BApartment value);
        void Remove(BApartment value);
        void RemoveAt(int index);
    }
}
