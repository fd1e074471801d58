namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Model;
    
    
    /// <summary>
    /// Provides enhanced Collection methods, including events for IAECModelNode
    /// </summary>
    public interface IAECModelNodeList : IAECModelNodeCollection {
        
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
        IAECModelNode this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new node.
        /// </summary>
        int Add(IAECModelNode value);
        void Clear();
        
        /// <summary>
        /// Determines whether the list contains the specified IAECModelNode
        /// </summary>
        /// <param name="value"> The IAECModelNode object</param>
        /// <returns>True if found</returns>
        bool Contains(IAECModelNode value);
        
        /// <summary>
        /// Determines the index of an IAECModelNode object
        /// </summary>
        /// <param name="value">The paramter</param>
        /// <returns>Index of the IAECModelNode object
        /// </returns>
        int IndexOf(IAECModelNode value);
        void Insert(int index, IAECModelNode value);
        void Remove(IAECModelNode value);
        void RemoveAt(int index);
    }
}
