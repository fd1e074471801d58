namespace Brivelin.MeltaBex.Collections {
	using Brivelin.MeltaBex.Public;
    using System;

    /// <summary>
    /// Supports a simple iteration over a non-generic collection.
    /// </summary>
    public interface ISceneNodeEnumerator {
    	/// <summary>
    	/// Gets the current element in the collection.
    	/// </summary>
    	/// 
    	/// <returns>
    	/// The current element in the collection.
    	/// </returns>
		ISceneNode Current { get; }

    	/// <summary>
    	/// Advances the enumerator to the next element of the collection.
    	/// </summary>
    	/// 
    	/// <returns>
    	/// true if the enumerator was successfully advanced to the next element;
    	/// false if the enumerator has passed the end of the collection.
    	/// </returns>
    	/// 
    	/// <exception cref="InvalidOperationException">The collection was modified after the enumerator was created.</exception>
    	bool MoveNext();

    	/// <summary>
    	/// Sets the enumerator to its initial position, which is before the first
    	/// element in the collection.
    	/// </summary>
    	/// 
    	/// <exception cref="InvalidOperationException">The collection was modified after the enumerator was created.</exception>
    	void Reset();
	}
}
