namespace Brivelin.CyAEC.Collections {
    using Brivelin.CyAEC.Model;
    
    
    /// <summary>
    /// Provides enhanced Collection methods, including events for BStory
    /// </summary>
    public interface IStoryList : IStoryCollection {
        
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
        /// Returns the StoryList entry at the specified index.
        /// </summary>
        BStory this[int index] {
            get;
            set;
        }
        /// <summary>
        /// Returns an int, which is presumably the position of the new story.
        /// </summary>
        int Add(BStory value);
        void Clear();
        
        /// <summary>
        /// Determines whether the StoryList contains the story
        /// </summary>
        /// <param name="value">The BStory object</param>
        /// <returns>True, if contained in list</returns>
        bool Contains(BStory value);
        
        /// <summary>
        /// Determines the index of the BStory object
        /// </summary>
        /// <param name="value">A BStory object</param>
        /// <returns>Index of BStory</returns>
        int IndexOf(BStory value);
        void Insert(int index, BStory value);
        void Remove(BStory value);
        void RemoveAt(int index);
    }
}
