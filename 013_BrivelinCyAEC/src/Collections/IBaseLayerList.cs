namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Elements;
    
    
    /// <summary>
    /// Provides enhanced Collection methods, including events for IBaseLayer
    /// </summary>
    public interface IBaseLayerList : IBaseLayerCollection {
        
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
        /// Returns the IBaseLayerList entry at the specified index.
        /// </summary>
        BaseLayer this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new layer.
        /// </summary>
        int Add(BaseLayer value);
        void Clear();
        
        /// <summary>
        /// Determines whether the IBaseLayerList contains a BaseLayer object
        /// </summary>
        /// <param name="value"> The BaseLayer object</param>
        /// <returns>True if found</returns>
        bool Contains(BaseLayer value);
        
        /// <summary>
        /// Determines whether the index of an BaseLayer object
        /// </summary>
        /// <param name="value">The BaseLayer object</param>
        /// <returns>Index of BaseLayer</returns>
        int IndexOf(BaseLayer value);
        void Insert(int index, BaseLayer value);
        void Remove(BaseLayer value);
        void RemoveAt(int index);
    }
}
