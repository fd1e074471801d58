using System;


namespace Brivelin.CySolid.Collections
{
	/// <summary>
	/// Enumerator to iterate through the elements of a collection.
	/// </summary>
	public interface ISolidEnumerator
	{
		/// <summary>
		/// Current element in the iteration. Can be <see langword="null" />, but <b>only</b> if the 
		/// <see cref="ISolidCollection"/> implementation &quot;knows&quot; that <see langword="null" /> is a valid element.
		/// <para><c>Null</c> should <b>not</b> be used to enumerate to the end of the iteration, this is the task of <see cref="MoveNext"/>.</para>
		/// </summary>
		/// <exception cref="InvalidOperationException" >When <see cref="ISolidCollection"/> items are modified.</exception>
		Solid Current { get; }
		/// <summary>
		/// Advance to the next element in the collection. 
		/// </summary>
		/// <returns><see langword="True"/> when there are more items to enumerate, <see langword="false"/> when 
		/// there are no more elements in the collection to be returned.</returns>
		bool MoveNext();

		/// <summary>
		/// Reset the enumerator to initial position.
		/// </summary>
		void Reset();
	}
	/// <summary>
	/// Represent an iteratable finite sized collection of items. The items are not accessed by an index, and are
	/// not garantied to be ordered in any way (unless <see cref="ISolidList"/> interface is used instead).
	/// </summary>
	public interface ISolidCollection
	{
		/// <summary>
		/// Number of elements in the collection. If less then <c>0</c>, then the collection does not have a size.
		/// </summary>
		int Count { get; }

		/// <summary>
		/// Is this a synchronized collection, allowing multi thread operations.
		/// </summary>
		bool IsSynchronized { get; }

		/// <summary>
		/// Object that can be used to synchronized access to the collection.
		/// </summary>
		object SyncRoot { get; }


		/// <summary>
		/// Copy the items in this collection to an array.
		/// </summary>
		/// <param name="array">Array to copy the items to. Defined in the caller. Collection size must be known.</param>
		/// <param name="arrayIndex">Index in the array from where to start copy. Collection elements does not 
		/// necessarily need to occupy adjacent array places, but their ordering must be
		/// retained.</param>
		void CopyTo(Solid[] array, int arrayIndex);

		/// <summary>
		/// Get, non <see langword="cloned" />, enumerator to the items in the collection.
		/// </summary>
		/// <returns>Collection enumerator.</returns>
		ISolidEnumerator GetEnumerator();
	}
	/// <summary>
	/// Like a <see cref="ISolidCollection"/>, but with <see langword="0" /> based index on the elementes, 
	/// and operations based on index. Ordering of the elements in the 
	/// underlying collection is guaranteed to be arranged in the list by the Insert/RemoveAt operations.
	/// </summary>
	public interface ISolidList : ISolidCollection
	{
		/// <summary>
		/// Does this list support growing and shrinking.
		/// </summary>
		bool IsFixedSize { get; }

		/// <summary>
		/// Does stored items in the list could not be removed or updated.
		/// </summary>
		bool IsReadOnly { get; }

		/// <summary>
		/// Get/set the item at index.
		/// </summary>
		/// <param name="index">Index where to store the item to add.</param>
		/// <returns>Item at the specified index.</returns>
		/// <exception cref="NotSupportedException">If <see cref="IsReadOnly"/> is <see langword="true" />.</exception>
		/// <exception cref="ArgumentOutOfRangeException" accessor="get">If index is not between <c>0</c> and <see cref="ISolidCollection.Count"/>.</exception>
		/// <exception cref="ArgumentOutOfRangeException" accessor="set">If index is less then <c>0</c> or 
		/// greater or equal to <see cref="ISolidCollection.Count" />.</exception>
		Solid this[int index] { get; set; }

		/// <summary>
		/// Add an item at the end of a list.
		/// </summary>
		/// <param name="value">Item to add.</param>
		/// <returns>The value at which the item was added.</returns>
		/// <exception cref="NotSupportedException">If this list has fixed size or is read-only.</exception>
		int Add(Solid value);

		/// <summary>
		/// Delete all items in the list.
		/// </summary>
		/// <exception cref="NotSupportedException">If this list has fixed size or is read-only.</exception>
		void Clear();

		/// <summary>
		/// Check if a this list contain an item.
		/// </summary>
		/// <param name="value">Item to check for.</param>
		/// <returns><see langword="True"/> if the item is in the list, <see langword="false" /> otherwise.</returns>
		bool Contains(Solid value);

		/// <summary>
		/// Get the zero based index of an item in the list.
		/// </summary>
		/// <param name="value">The item to check.</param>
		/// <returns>The zero based index of the item in the list. <c>-1</c> if the item is not found.</returns>
		int IndexOf(Solid value);

		/// <summary>
		/// Insert an item in the list at a 0 based index.
		/// </summary>
		/// <param name="index">Index where to insert.</param>
		/// <param name="value">Item to insert.</param>
		/// <exception cref="NotSupportedException">If this list has fixed size or is read-only.</exception>
		/// <exception cref="ArgumentOutOfRangeException">If the index is less then <c>0</c> or greater then <see cref="ISolidCollection.Count"/>.</exception>
		void Insert(int index, Solid value);

		/// <summary>
		/// Remove an item from this list.
		/// </summary>
		/// <param name="value">Item to remove.</param>
		/// <exception cref="NotSupportedException">If this list has fixed size or is read-only.</exception>
		void Remove(Solid value);

		/// <summary>
		/// Remove an element from the list at a given, zero based, index.
		/// </summary>
		/// <param name="index">Index where the element to remove is stored.</param>
		/// <exception cref="NotSupportedException">If this list has fixed size or is read-only.</exception>
		/// <exception cref="ArgumentOutOfRangeException">If index is less then <c>0</c> or greater then <see cref="ISolidCollection.Count"/>.</exception>
		void RemoveAt(int index);
	}
}
