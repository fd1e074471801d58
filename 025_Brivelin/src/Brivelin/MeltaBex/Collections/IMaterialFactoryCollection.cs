namespace Brivelin.MeltaBex.Collections {
    using System;
    using System.Collections;
	using Brivelin.MeltaBex.Public;

    /// <summary>
    /// Defines size, enumerators, and synchronization methods for all nongeneric
    /// collections.
    /// </summary>
    public interface IMaterialFactoryCollection {
    	/// <summary>
    	/// Gets the number of elements contained in the <see
    	/// cref="ICollection"/>.
    	/// </summary>
    	/// 
    	/// <returns>
    	/// The number of elements contained in the <see cref="ICollection"/>.
    	/// </returns>
	    Int32 Count { get; }

    	/// <summary>
    	/// Gets a value indicating whether access to the <see cref="ICollection"/>
    	/// is synchronized (thread safe).
    	/// </summary>
    	/// 
    	/// <returns>
    	/// true if access to the <see cref="ICollection"/> is synchronized
    	/// (thread safe); otherwise, false.
    	/// </returns>
    	bool IsSynchronized { get; }

    	/// <summary>
    	/// Gets an object that can be used to synchronize access to the <see
    	/// cref="ICollection"/>.
    	/// </summary>
    	/// 
    	/// <returns>
    	/// An object that can be used to synchronize access to the <see
    	/// cref="ICollection"/>.
    	/// </returns>
    	object SyncRoot { get; }

    	/// <summary>
    	/// Copies the elements of the collection to an array, starting at the given array index.
    	/// </summary>
    	/// 
    	/// <param name="array">The destination array.</param>
    	/// <param name="arrayIndex">The index in <em>array</em> at which copying begins.</param>
    	/// <exception cref="ArgumentNullException"><em>array</em> is null.</exception>
    	/// <exception cref="ArgumentException"><em>array</em> is multidimensional.</exception>
    	/// <exception cref="ArgumentException">the number of elements in the source <see cref="ICollection"/> is greater than the available space from <em>arrayIndex</em> to the end of the destination array.</exception>
    	/// <exception cref="InvalidCastException">the type of the source <see cref="ICollection"/> cannot be cast automatically to the type of the destination <em>array</em>.</exception>
    	void CopyTo(IMaterialFactory[] array, Int32 arrayIndex);

    	/// <summary>
    	/// Returns an enumerator that can iterate through a collection.
    	/// </summary>
    	/// 
    	/// <returns>
    	/// An enumerator that can be used to iterate through the collection.
    	/// </returns>
    	IMaterialFactoryEnumerator GetEnumerator();
    }
}
