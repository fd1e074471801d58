namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements;
    
    
    /// <summary>
    /// Provides enhanced Collection methods, including events for IAECElement
    /// </summary>
    public interface IAECElementList : IAECElementCollection {
        
        /// <summary>
        /// Returns whether this IAECElementList instance uses a fixed size.
        /// </summary>
        bool IsFixedSize {
            get;
        }
        
        /// <summary>
        /// Returns whether this IAECElementList instance is read-only.
        /// </summary>
        bool IsReadOnly {
            get;
        }
        
        /// <summary>
        /// Returns the IAECElementList entry at the specified index.
        /// </summary>
        IAECElement this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new element.
        /// </summary>
        int Add(IAECElement value);
        void Clear();
        
        /// <summary>
        /// Determines whether the AECElements contains a IAECElement object
        /// </summary>
        /// <param name="value">The AECElement</param>
        /// <returns>True if found</returns>
        bool Contains(IAECElement value);
        
        /// <summary>
        /// Determines whether the index of an IAECElement object
        /// </summary>
        /// <param name="value">The AECElement</param>
        /// <returns>Index of value</returns>
        int IndexOf(IAECElement value);
        /// <summary>
        /// Inserts value at the given position.
        /// </summary>
        void Insert(int index, IAECElement value);
        void Remove(IAECElement value);
        void RemoveAt(int index);
    }
}
