using IUA = A.UA;
using System;

using Brivelin.CyCore;

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Implements a variable-size List that uses an array of objects to store the
	/// elements.
	/// A List has a capacity, which is the allocated length
	/// of the internal array. As elements are added to a List, the capacity
	/// of the List is automatically increased as required by reallocating the
	/// internal array.
	/// </summary>
	/// <remarks>
	/// If the elements to be added to a <see cref="CustomTaskList"/> can be determined
	/// beforehand, use the <see cref="CustomTaskList"/>(int) constructor. It allows creating the
	/// list with the right capacity right off the bat and can significantly
	/// improve performance by avoiding re-allocations of the internal array as
	/// elements are added, especially when the size of the list is expected
	/// to reach several thousands of elements.
	/// </remarks>
	[System.Serializable]
	public class CustomTaskList : ICustomTaskList, ICustomTaskCollection, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable, System.ICloneable
	{
		[NineRays.Obfuscator.NotObfuscateAttribute] private readonly Data /*!*/ _data;
		/// <summary>
		/// Shares the given Data instead of copying it, so a ReadOnlyList built on another list's
		/// Data sees every later change made through that list.
		/// </summary>
		private CustomTaskList(Data /*!*/ data) /* M3 */
		{
			_data = data;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="CustomTaskList"/> class that is empty
		/// and has the default initial capacity.
		/// </summary>
		public CustomTaskList() /* M3 */
		{
			_data = new Data();
			_data.Items = new CustomTask[Data.DefaultCapacity];
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="CustomTaskList"/> class that is empty and has 
		/// the specified initial capacity.
		/// </summary>
		/// <param name="capacity">The initial capacity of the <see cref="CustomTaskList"/>.</param>
		public CustomTaskList(int capacity) /* M3 */
		{
			// Zero is allowed and creates an empty backing array. The first Add then grows it to
			// DefaultCapacity.
			if (capacity < 0)
				throw new ArgumentOutOfRangeException(IUA.L(41131), (object)capacity, IUA.L(40641));

			_data = new Data();
			_data.Items = new CustomTask[capacity];
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="CustomTaskList"/> class containing 
		/// elements copied from the specified <see cref="CustomTaskList"/>.
		/// </summary>
		/// <param name="collection">The <see cref="CustomTaskList"/> whose elements are copied to the new collection.</param>
		public CustomTaskList(CustomTaskList collection) /* M3 */
		{
			if (collection == null)
				throw new ArgumentNullException(IUA.L(35415));

			_data = new Data();
			// The new backing array is exactly as long as the source's Count. Only the used slots
			// of the source array are copied, not its spare capacity.
			_data.Items = new CustomTask[collection.Count];
			AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="CustomTaskList"/> class containing
		/// elements copied from the specified <see cref="Array"/>.
		/// </summary>
		/// <param name="array">The <see cref="Array"/> whose elements are copied to the new collection.</param>
		public CustomTaskList(CustomTask[] /*!*/ array) /* M3 */
		{
			if (array == null)
				throw new ArgumentNullException(IUA.L(40765));

			_data = new Data();
			// The array's length sets both the capacity and the number of items added.
			_data.Items = new CustomTask[array.Length];
			AddRange(array, array.Length);
		}
// ------------------- Properties -----------------

				/// <summary>
		/// Gets or sets the capacity of the <see cref="CustomTaskList"/>. This value
		/// is the number of elements that the <see cref="CustomTaskList"/> can store
		/// before it must again reallocate internal memory. 
		/// </summary>
		/// <exception cref="ArgumentOutOfRangeException"> is set to a value that is less than <see cref="Count"/>.</exception>
		/// <value>The capacity of the <see cref="CustomTaskList"/>. This value
		/// is the number of elements that the <see cref="CustomTaskList"/> can store
		/// before it must again reallocate internal memory. 
		/// </value>
		public virtual int Capacity
		{
			get 
			{
				return _data.Items.Length;
			}
			set /*!*/ 
			{
				// Capacity can never drop below Count, which keeps Trim's copy of Count items
				// within the new array.
				if (value < _data.Count) 
				{
					throw new ArgumentOutOfRangeException(IUA.L(40559), value, IUA.L(40576));
				}
				_data.Trim(value);
			}
		}

		/// <summary>
		/// Gets the number of valid entries contained in the <see cref="CustomTaskList"/>.
		/// </summary>
		/// <value> The number of valid entries in the <see cref="CustomTaskList"/>.</value>
		public  int Count
		{
			get  {return _data.Count;}
		}

		/// <summary>
		/// Gets a value indicating whether the <see cref="CustomTaskList"/> has a fixed size.
		/// </summary>
		/// <value>
		/// <b>true</b> if the <see cref="CustomTaskList"/> has a fixed size; otherwise, <b>false</b>.
		/// </value>
		public virtual bool IsFixedSize
		{
			get  {return false;}
		}

		/// <summary>
		/// Gets a value indicating whether the <see cref="CustomTaskList"/> is read-only.
		/// </summary>
		/// <value>
		/// <b>true</b> if the <see cref="CustomTaskList"/> is read-only; otherwise, <b>false</b>.
		/// </value>
		public virtual bool IsReadOnly
		{
			get {return false;}
		}

		/// <summary>
		/// Gets a value indicating whether access to the <see cref="CustomTaskList"/> is synchronized (thread-safe).
		/// </summary>
		/// <value>
		///    Always <b>false</b>.
		/// </value>
		public bool IsSynchronized
		{
			get {return false;}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the objects in the list are unique.
		/// </summary>
		/// <exception cref="InvalidOperationException">Attempt was made to set the value to 
		/// <b>true</b>, while the objects in the list are not unique.
		/// </exception>
		/// <value>
		/// <b>true</b> if the objects in the list are unique; otherwise, <b>false</b>.
		/// </value>
		public virtual bool IsUnique
		{
			get {return _data.IsUnique;}
			set /*!*/ 
			{
				// Setting the same value again is a no-op. Turning uniqueness on first scans the
				// existing items and throws if any duplicate is found, leaving the flag unchanged.
				if (value == _data.IsUnique)
					return;
				// Turning uniqueness off needs no check.
				if (value)
					AssertUnique();
				_data.IsUnique = value;
			}
		}

		/// <summary>
		/// Gets or sets the element at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index of the element to get or set.</param>
		/// <value>
		/// The element at the specified index.
		/// </value>
		/// <exception cref="ArgumentOutOfRangeException">
		/// <para><paramref name="index"/> is less than zero.</para>
		/// <para>-or-</para>
		/// <para><paramref name="index"/> is equal to or greater than <see cref="Count"/>.</para>
		/// </exception>
		public virtual CustomTask this[int index]
		{
			get 
			{
				if (index < 0)
					throw new ArgumentOutOfRangeException(IUA.L(9338), (object)index, IUA.L(40641));
				if (index >= _data.Count)
					throw new ArgumentOutOfRangeException(IUA.L(9338), (object)index, IUA.L(40698));
				return (_data.Items[index]);
			}
			set /*!*/ 
			{
				if (index < 0)
					throw new ArgumentOutOfRangeException(IUA.L(9338), (object)index, IUA.L(40641));
				if (index >= _data.Count)
					throw new ArgumentOutOfRangeException(IUA.L(9338), (object)index, IUA.L(40698));
				// The uniqueness check runs before the write, so a rejected value leaves the slot
				// untouched.
				if (_data.IsUnique)
					AssertUnique(value, index);
				_data.Items[index] = value;
			}
		}

		object System.Collections.IList.this[int index]
		{
			get { return this[index]; }
			// A value of the wrong type throws InvalidCastException from the cast. A null value
			// passes the cast and is stored.
			set { this[index] = (CustomTask)value; }
		}

		/// <summary>
		/// Gets an object that can be used to synchronize access to the <see cref="CustomTaskList"/>.
		/// </summary>
		/// <value>
		/// An object that can be used to synchronize access to the <see cref="CustomTaskList"/>.
		/// </value>
		public object SyncRoot
		{
			// The lock object is the shared Data, so a list and every read-only view over it lock
			// on the same object.
			get {return _data;}
		}


		// ------------------- Methods -----------------

				/// <summary>
		/// Adds an object to the end of the <see cref="CustomTaskList"/>.
		/// </summary>
		/// <param name="value">The <see cref="CustomTask"/> to be added to the end of the <see cref="CustomTaskList"/>.</param>
		/// <exception cref="NotSupportedException"><see cref="IsUnique"/><b>=true</b> and list already contains an object equal to <paramref name="value"/>.</exception>
		/// <returns>The <see cref="CustomTaskList"/> index at which the value has been added.</returns>
		public virtual int Add(CustomTask value) /* M3 */
		{
			if (_data.IsUnique)
				AssertUnique(value);

			int count = _data.Count;
			// Growth happens only when the array is completely full. EnsureCapacity doubles the
			// size, so a long run of Adds reallocates rarely.
			if (count == _data.Items.Length)
				_data.EnsureCapacity(count + 1);

			_data.Items[count] = value;
			// The post-increment returns the old Count, which is the index the item was just
			// stored at.
			return _data.Count++;
		}

		int System.Collections.IList.Add(object value)
		{
			return Add((CustomTask)value);
		}
		
		/// <summary>
		/// Adds the elements of an <see cref="CustomTaskList"/> to the end of this <see cref="CustomTaskList"/>.
		/// </summary>
		/// <param name="collection">The <see cref="CustomTaskList"/> whose elements should be added to the end of this <see cref="CustomTaskList"/>.</param>
		/// <exception cref="NotSupportedException"><see cref="IsUnique"/><b>=true</b> and list already contains objects
		/// of <paramref name="collection"/>.</exception>
		public virtual void AddRange(CustomTaskList /*!*/ collection) /* M3 */
		{
			if (collection == null)
				throw new ArgumentNullException(IUA.L(35415));

			AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Adds the elements of an <see cref="Array"/> to the end of this <see cref="CustomTaskList"/>.
		/// </summary>
		/// <param name="array">The <see cref="Array"/> whose elements should be added to the end of the <see cref="CustomTaskList"/>.</param>
		/// <exception cref="NotSupportedException"><see cref="IsUnique"/><b>=true</b> and list already contains objects of <paramref name="array"/>.</exception>
		public virtual void AddRange(CustomTask[] /*!*/ array) /* M3 */
		{
			if (array == null)
				throw new ArgumentNullException(IUA.L(40765));

			AddRange(array, array.Length);
		}

		/// <summary>
		/// Searches a the entire sorted <see cref="CustomTaskList"/> for an element
		/// using the specified comparer and returns the zero-based index of the element.
		/// </summary>
		/// <param name="value">The <see cref="CustomTask"/> object to locate.</param>
		/// <param name="comparer">The <see cref="System.Collections.IComparer"/> implementation to use when comparing elements.</param>
		/// <returns>
		/// The zero-based index of <paramref name="value"/> in the sorted 
		/// <see cref="CustomTaskList"/>,	if <paramref name="value"/> is found; 
		/// otherwise, a negative number that is the bitwise complement of the index 
		/// of the next element that is larger than <paramref name="value"/> or, 
		/// if there is no larger element, the bitwise complement of <see cref="Count"/>.
		/// </returns>
		/// <remarks>
		/// The <see cref="CustomTaskList"/> must already be sorted according to the same <see cref="System.Collections.IComparer"/> 
		/// implementation; otherwise, the result is incorrect.
		/// 
		/// Comparing <b>null</b> with any object is allowed and does not generate 
		/// an exception when using <see cref="System.Collections.IComparer"/>. When sorting a list, 
		/// <b>null</b> is considered to be less than any other object.
		/// </remarks>
		public int BinarySearch(CustomTask value, System.Collections.IComparer comparer) /* M3 */
		{
			// Only the first Count slots are searched, so the unused tail of the backing array is
			// never examined.
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}

		/// <summary>
		/// Searches a range of elements in the sorted <see cref="CustomTaskList"/> for an element 
		/// using the specified <see cref="System.Collections.IComparer"/> implementation and returns the 
		/// zero-based index of the element.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to search.</param>
		/// <param name="count">The length of the range to search.</param>
		/// <param name="value">The <see cref="CustomTask"/> object to locate.</param>
		/// <param name="comparer">The <see cref="System.Collections.IComparer"/> implementation to use when comparing elements. </param>
		/// <returns>
		/// The zero-based index of <paramref name="value"/> in the sorted 
		/// <see cref="CustomTaskList"/>, if <paramref name="value"/> is found; 
		/// otherwise, a negative number that is the bitwise complement of the index 
		/// of the next element that is larger than <paramref name="value"/> or, 
		/// if there is no larger element, the bitwise complement of <paramref name="count"/>.
		/// </returns>
		/// <remarks>
		/// The <see cref="CustomTaskList"/> must already be sorted according to the same <see cref="System.Collections.IComparer"/> 
		/// implementation; otherwise, the result is incorrect.
		/// 
		/// Comparing <b>null</b> with any object is allowed and does not generate 
		/// an exception when using <see cref="System.Collections.IComparer"/>. When sorting a list, 
		/// <b>null</b> is considered to be less than any other object.
		/// </remarks>
		/// <exception cref="ArgumentOutOfRangeException"><paramref name="index"/> is less than zero.</exception>
		/// <exception cref="ArgumentOutOfRangeException"><paramref name="count"/> is less than zero.</exception>
		/// <exception cref="ArgumentException"><paramref name="index"/> and <paramref name="count"/>
		/// do not denote a valid range of elements in the <see cref="CustomTaskList"/>.
		/// </exception>
		public int BinarySearch(int index, int count, CustomTask value, System.Collections.IComparer comparer) /* M3 */
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException(IUA.L(9338), (object)index, IUA.L(40641));
			if (count < 0)
				throw new ArgumentOutOfRangeException(IUA.L(40835), (object)count, IUA.L(40641));
			// The range must end at or before Count, so slots past the used items are never
			// searched.
			if (index + count > _data.Count)
				throw new ArgumentException(IUA.L(40846));

			// The list must already be sorted with the same comparer over this range, or the
			// result is meaningless.
			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		/// <summary>
		/// Removes all elements from the <see cref="CustomTaskList"/>.
		/// </summary>
		/// <remarks>
		/// The <see cref="Capacity"/> of a <see cref="CustomTaskList"/> remains unchanged;
		/// invoke <see cref="TrimToSize">TrimToSize</see>
		/// to reduce <see cref="Capacity">Capacity</see>.
		/// </remarks>
		public virtual void Clear() /* M3 */
		{
			if (_data.Count == 0)
				return;

			// Clearing releases the references held in the used slots. Capacity is left unchanged.
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}

		/// <summary>
		/// Creates a shallow copy of the <see cref="CustomTaskList"/>.
		/// </summary>
		/// <returns>A shallow copy of the <see cref="CustomTaskList"/>.</returns>
		public virtual object Clone() /* M3 */
		{
			// The clone's capacity equals Count, not the source's capacity. IsUnique is copied
			// with the items, so the clone enforces the same rule.
			CustomTaskList clone = new CustomTaskList(_data.Count);
			Array.Copy(_data.Items, 0, clone._data.Items, 0, _data.Count);
			clone._data.Count = _data.Count;
			clone._data.IsUnique = _data.IsUnique;
			return (clone);
		}

		/// <summary>
		/// Determines whether an element is in the <see cref="CustomTaskList"/>.
		/// </summary>
		/// <param name="value">
		/// The <see cref="CustomTask"/> to locate in the <see cref="CustomTaskList"/>.
		/// </param>
		/// <returns>
		/// <b>true</b>, if <paramref name="value"/> is found in the <see cref="CustomTaskList"/>; 
		/// otherwise, <b>false</b>.
		/// </returns>
		public bool Contains(CustomTask value)
		{
			return IndexOf(value) >= 0;
		}

		bool System.Collections.IList.Contains(object value)
		{
			return Contains((CustomTask)value);
		}

		/// <summary>
		/// Copies the entire <see cref="CustomTaskList"/> to a one-dimensional 
		/// <see cref="Array"/> of type <see cref="CustomTask"/>.
		/// </summary>
		/// <param name="array">
		/// The one-dimensional <see cref="Array"/> of type <see cref="CustomTask"/> that 
		/// is the destination of the elements copied from <see cref="CustomTaskList"/>. 
		/// The <see cref="Array"/> must have zero-based indexing.
		/// </param>
		/// <exception cref="ArgumentNullException">
		/// <para><paramref name="array"/> is a <b>null</b>.</para>
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <para>The type of the source <see cref="CustomTask"/> cannot be cast automatically to
		/// the type of the destination <paramref name="array"/>.</para>
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <para><paramref name="array"/> has more than one dimension.</para>
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <para>The number of elements in the source <see cref="CustomTaskList"/> is greater 
		/// than the number of elements that the destination <paramref name="array"/> can contain.</para>
		/// </exception>
		public void CopyTo(CustomTask[] array)
		{
			((System.Collections.ICollection)this).CopyTo(array, 0);
		}

		/// <summary>
		/// Copies the <see cref="CustomTaskList"/> to a one-dimensional 
		/// <see cref="Array"/> of type <see cref="CustomTask"/>, starting at the specified index 
		/// of the target array.
		/// </summary>
		/// <param name="array">
		/// The one-dimensional <see cref="Array"/> of type <see cref="CustomTask"/> that 
		/// is the destination of the elements copied from <see cref="CustomTaskList"/>. 
		/// The <see cref="Array"/> must have zero-based indexing.
		/// </param>
		/// <param name="arrayIndex">
		/// The zero-based index in <paramref name="array"/> at which copying begins.
		/// </param>
		/// <exception cref="ArgumentNullException">
		/// <para><paramref name="array"/> is a <b>null</b>.</para>
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <para>The type of the source <see cref="CustomTask"/> cannot be cast automatically to
		/// the type of the destination <paramref name="array"/>.</para>
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <para><paramref name="array"/> has more than one dimension.</para>
		/// </exception>
		/// <exception cref="ArgumentOutOfRangeException">
		/// <para><paramref name="arrayIndex"/> is less than zero.</para>
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <para>The number of elements in the source <see cref="CustomTaskList"/> is greater 
		/// than the available space from <paramref name="arrayIndex"/> to the end of the 
		/// destination <paramref name="array"/>.</para>
		/// </exception>
		public void CopyTo(CustomTask[] /*!*/ array, int arrayIndex) {
			((System.Collections.ICollection)this).CopyTo(array, arrayIndex);
		}

		void System.Collections.ICollection.CopyTo(Array /*!*/ array, int index) /* M3 */
		{
			// Validation runs before the copy, so a bad argument throws before anything is written
			// to the target.
			_data.Validate(array, index);
			Array.Copy(_data.Items, 0, array, index, _data.Count);
		}

		/// <summary>
		/// Returns an enumerator that can iterate through the <see cref="CustomTaskList"/>.
		/// </summary>
		/// <returns>An <see cref="ICustomTaskEnumerator"/> for the entire <see cref="CustomTaskList"/>.</returns>
		public ICustomTaskEnumerator GetEnumerator() /* M3 */
		{
			return new Enumerator(_data);
		}

		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			// The cast succeeds because Enumerator implements the non-generic IEnumerator.
			return (System.Collections.IEnumerator)GetEnumerator();
		}

		/// <summary>
		/// Returns the zero-based index of the first occurrence of a value in the 
		/// <see cref="CustomTaskList"/> or in a portion of it.
		/// </summary>
		/// <param name="value">The <see cref="CustomTask"/> object to locate in the <see cref="CustomTaskList"/>.</param>
		/// <returns>The zero-based index of the first occurrence of <paramref name="value"/> within the entire <see cref="CustomTaskList"/>, 
		/// if found; otherwise, -1.</returns>
		public int IndexOf(CustomTask value) /* M3 */
		{
			int count = _data.Count;
			CustomTask[] items = _data.Items;
			if (value == null)
			{
				for (int i = 0; i < count; i++)
				{
					if (items[i] == null)
						return i;
				}
				return -1;
			}
			else
			{
				for (int i = 0; i < count; i++)
				{
					// Matching is by reference only, so two distinct CustomTask objects count as
					// different even if they hold equal data. Uniqueness, Contains and Remove all
					// follow this rule.
					if (object.ReferenceEquals(value, items[i]))
						return i;
				}
				return -1;
			}
		}

		int System.Collections.IList.IndexOf(object value)
		{
			return IndexOf((CustomTask)value);
		}

		/// <summary>
		/// Inserts an element into the <see cref="CustomTaskList"/> at the specified index.
		/// </summary>
		/// <param name="index">The index at which <paramref name="value"/>
		/// should be inserted.</param>
		/// <param name="value">The <see cref="CustomTask"/> to insert.</param>
		/// <exception cref="ArgumentOutOfRangeException"> <para><paramref name="index"/> is less than zero.</para>
		/// <para> -or -</para>
		/// <para><paramref name="index"/> is greater than <see cref="Count"/>.</para></exception>
		/// <exception cref="NotSupportedException"><see cref="IsUnique"/><b>=true</b> and list already contains an object equal to <paramref name="value"/>.</exception>
		public virtual void Insert(int index, CustomTask value) /* M3 */
		{
			int count = _data.Count;
			if (index < 0)
				throw new ArgumentOutOfRangeException(IUA.L(9338), (object)index, IUA.L(40641));
			// index may equal Count, which appends the item at the end.
			if (index > count)
				throw new ArgumentOutOfRangeException(IUA.L(9338), (object)index, IUA.L(40776));

			if (_data.IsUnique)
				AssertUnique(value);

			// Growth must happen before the shift, because the shift writes one slot past the
			// current Count.
			if (count == _data.Items.Length)
				_data.EnsureCapacity(count + 1);
			
			if (index < count)
			{
				// Items from index to the end shift up by one to open the slot. The capacity check
				// above guarantees there is room for the last item to move.
				Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
			}
			_data.Items[index] = value;
			++_data.Count;
		}

		void System.Collections.IList.Insert(int index, object value)
		{
			Insert(index, (CustomTask)value);
		}

		/// <summary>
		/// Returns a read-only <see cref="CustomTaskList"/> wrapper for the specified list.
		/// </summary>
		/// <param name="collection">The <b>CustomTaskList</b> to wrap.</param>
		/// <returns>A read-only wrapper around the <see cref="CustomTaskList"/>.</returns>
		public static CustomTaskList ReadOnly(CustomTaskList /*!*/ collection) /* M3 */
		{
			if (collection == null)
				throw new ArgumentNullException(IUA.L(35415));

			// The view wraps the same Data, so it reflects later changes made through the original
			// list.
			return new ReadOnlyList(collection._data);
		}

		/// <summary>
		/// Removes the specified value from the <see cref="CustomTaskList"/>.
		/// </summary>
		/// <param name="value">The <see cref="CustomTask"/> to remove.</param>
		public void Remove(CustomTask value) /* M3 */
		{
			// Remove uses reference matching, and only the first occurrence is removed.
			int index = IndexOf(value);
			if (index >= 0)
				RemoveAt(index);
		}

		void System.Collections.IList.Remove(object value)
		{
			Remove((CustomTask)value);
		}

		/// <summary>
		/// Removes the element at the specified index from the <see cref="CustomTaskList"/>.
		/// </summary>
		/// <param name="index">The zero-based index of the element to remove.</param>
		/// <exception cref="ArgumentOutOfRangeException">
		/// <para><paramref name="index"/> is less than zero.</para>
		/// <para>-or-</para>
		/// <para><paramref name="index"/> is equal to or greater than <see cref="Count"/>.</para>
		/// </exception>
		public virtual void RemoveAt(int index) /* M3 */
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException(IUA.L(9338), (object)index, IUA.L(40641));
			if (index >= _data.Count)
				throw new ArgumentOutOfRangeException(IUA.L(9338), (object)index, IUA.L(40698));

			Data data = _data;
			// Count is decremented first, so last is the index of the old final item. For example,
			// with Count 5 and index 1, last is 4 and the three items at 2..4 move down to 1..3.
			// Slot 4 is then set to null so the list does not keep the removed reference alive.
			int last = --data.Count;
			int position = index;
			CustomTask[] items = data.Items;
		 	if (position < last)
				Array.Copy(items, position + 1, items, position, last - position);
			items[last] = null;
		}

		/// <summary>
		/// Removes a range of elements from the <see cref="CustomTaskList"/>.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range of elements to remove.</param>
		/// <param name="count">The number of elements to remove.</param>
		/// <exception cref="ArgumentOutOfRangeException"><paramref name="index"/> is less than zero.</exception>
		/// <exception cref="ArgumentOutOfRangeException"><paramref name="count"/> is less than zero.</exception>
		/// <exception cref="ArgumentException"><paramref name="index"/> and <paramref name="count"/>
		/// do not denote a valid range of elements in the <see cref="CustomTaskList"/>.
		/// </exception>
		public virtual void RemoveRange(int index, int count) /* M3 */
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException(IUA.L(9338), (object)index, IUA.L(40641));
			if (count < 0)
				throw new ArgumentOutOfRangeException(IUA.L(40835), (object)count, IUA.L(40641));
			// The range must lie within the used items. For example, with Count 10, index 8 and
			// count 3 are rejected.
			if (index + count > _data.Count)
				throw new ArgumentException(IUA.L(40846));

			// An empty range leaves the list unchanged, with nothing shifted or cleared.
			if(count == 0)
				return;

			// Count is reduced first, so _data.Count - index is the length of the tail to shift.
			// For example, with Count 10, index 2 and count 3, Count becomes 7, five items move
			// from 5..9 to 2..6, and slots 7..9 are cleared.
			_data.Count -= count;
			if (index < _data.Count)
			{
				Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			}
			Array.Clear(_data.Items, _data.Count, count);
		}

		/// <summary>
		/// Reverses the order of the elements in the entire <see cref="CustomTaskList"/>.
		/// </summary>
		public virtual void Reverse() /* M3 */
		{
			// Only the used slots are reversed. Lists of zero or one item are left as they are.
			if (_data.Count > 1)
				Array.Reverse(_data.Items, 0, _data.Count);
		}

		/// <summary>
		/// Reverses the order of the elements in the specified range.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to reverse.</param>
		/// <param name="count">The number of elements in the range to reverse.</param>
		/// <exception cref="ArgumentOutOfRangeException"><paramref name="index"/> is less than zero.</exception>
		/// <exception cref="ArgumentOutOfRangeException"><paramref name="count"/> is less than zero.</exception>
		/// <exception cref="ArgumentException"><paramref name="index"/> and <paramref name="count"/>
		/// do not denote a valid range of elements in the <see cref="CustomTaskList"/>.
		/// </exception>
		public virtual void Reverse(int index, int count) /* M3 */
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException(IUA.L(9338), (object)index, IUA.L(40641));
			if (count < 0)
				throw new ArgumentOutOfRangeException(IUA.L(40835), (object)count, IUA.L(40641));
			if (index + count > _data.Count)
				throw new ArgumentException(IUA.L(40846));

			// Ranges shorter than two items are left unchanged.
			if (count > 1 && _data.Count > 1)
				Array.Reverse(_data.Items, index, count);
		}

		/// <summary>
		/// Sorts the elements in the entire <see cref="CustomTaskList"/> 
		/// using the <see cref="IComparable"/> implementation of each element in the 
		/// <see cref="CustomTaskList"/>.
		/// </summary>
		/// <remarks>
		/// Comparing <b>null</b> with any object is allowed and does not generate 
		/// an exception. When sorting a list, <b>null</b> is considered to be less 
		/// than any other object. 
		/// </remarks>
		public virtual void Sort() /* M3 */
		{
			// Sorting covers only the used slots. With no comparer given, each item's IComparable
			// implementation is used.
			if (_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count);
		}

		/// <summary>
		/// Sorts the elements in the entire <see cref="CustomTaskList"/> using the specified comparer.
		/// </summary>
		/// <param name="comparer">
		/// The <see cref="System.Collections.IComparer"/> implementation to use when comparing 
		/// elements, or <b>null</b> to use the <see cref="IComparable"/> 
		/// implementation of each element.
		/// </param>
		/// <remarks>
		/// Comparing <b>null</b> with any object is allowed and does not generate 
		/// an exception. When sorting a list, <b>null</b> is considered to be less 
		/// than any other object. 
		/// </remarks>
		public virtual void Sort(System.Collections.IComparer comparer) /* M3 */
		{
			if (_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count, comparer);
		}

		/// <summary>
		/// Sorts the elements in a range of elements in <see cref="CustomTaskList"/>
		/// using the specified comparer.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to sort.</param>
		/// <param name="count">The length of the range to sort.</param>
		/// <param name="comparer">
		/// The <see cref="System.Collections.IComparer"/> implementation to use when comparing 
		/// elements, or <b>null</b> to use the <see cref="IComparable"/> 
		/// implementation of each element.
		/// </param>
		/// <exception cref="ArgumentOutOfRangeException"><paramref name="index"/> is less than zero.</exception>
		/// <exception cref="ArgumentOutOfRangeException"><paramref name="count"/> is less than zero.</exception>
		/// <exception cref="ArgumentException"><paramref name="index"/> and <paramref name="count"/>
		/// do not denote a valid range of elements in the <see cref="CustomTaskList"/>.
		/// </exception>
		/// <remarks>
		/// Comparing <b>null</b> with any object is allowed and does not generate 
		/// an exception. When sorting a list, <b>null</b> is considered to be less 
		/// than any other object.
		/// </remarks>
		public virtual void Sort(int index, int count, System.Collections.IComparer comparer) /* M3 */
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException(IUA.L(9338), (object)index, IUA.L(40641));
			if (count < 0)
				throw new ArgumentOutOfRangeException(IUA.L(40835), (object)count, IUA.L(40641));
			if (index + count > _data.Count)
				throw new ArgumentException(IUA.L(40846));

			// Ranges shorter than two items are left unchanged, so the comparer is never called
			// for them.
			if (count > 1 && _data.Count > 1)
				Array.Sort(_data.Items, index, count, comparer);
		}

		/// <summary>
		/// Copies the elements of the <see cref="CustomTaskList"/> to a new array of type <see cref="CustomTask"/>.
		/// </summary>
		/// <returns>An array containing copies of the elements of the <see cref="CustomTaskList"/>.</returns>
		public CustomTask[] ToArray() /* M3 */
		{
			CustomTask[] result = new CustomTask[_data.Count];
			// The result is exactly Count long. It is a new array, so changes to it do not affect
			// the list.
			Array.Copy(_data.Items, result, _data.Count);
			return result;
		}

		/// <summary>
		/// Sets the capacity to the actual number of elements in the <see cref="CustomTaskList"/>.
		/// </summary>
		public virtual void TrimToSize() /* M3 */
		{
			// Trim releases the spare capacity beyond Count.
			_data.Trim(_data.Count);
		}

// ------------------- Private implementation -----------------

		private void AddRange(CustomTask[] /*!*/ items, int count) /* M3 */
		{
			// An empty range returns before any uniqueness check or growth.
			if (count == 0)
				return;
			if (_data.IsUnique)
			{
				for (int i = 0; i < count; i++)
				{
					AssertUnique(items[i]);
					for (int j = 0; j < i; j++)
						if (object.ReferenceEquals(items[i], items[j]))
							throw new NotSupportedException(IUA.L(41024));
				}
			}
			// Growth happens at most once per range, to at least Count plus count.
			if (_data.Count + count > _data.Items.Length)
				_data.EnsureCapacity(_data.Count + count);
			// Copying starts at the current Count, so the new items follow the existing ones in
			// their original order.
			Array.Copy(items, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		}

		private void AssertUnique() /* M3 */
		{
			CustomTask[] items = _data.Items;
			// IndexOf returns the first match, so an index lower than i means an equal entry
			// appears earlier. The scan stops at 1 because the item at 0 has nothing before it.
			// Each step is a linear search, so the check is quadratic in Count.
			for (int i = _data.Count - 1 ; i > 0 ; i--)
			{
				if(IndexOf(items[i]) < i)
					throw new InvalidOperationException(IUA.L(40933));
			}
		}

		private void AssertUnique(CustomTask value) /* M3 */
		{
			if(IndexOf(value) >= 0)
				throw new NotSupportedException(IUA.L(41024));
		}
	
		private void AssertUnique(CustomTask value, int index) /* M3 */
		{
			int found = IndexOf(value);
			// Finding the value at the same index is allowed, so assigning an item back into its
			// own slot does not count as a duplicate.
			if (found >= 0 && found != index)
				throw new NotSupportedException(IUA.L(41024));
		}

		[Serializable, NineRays.Obfuscator.NotObfuscateAttribute]
		private sealed class Data /* M4 */ {
			/// <summary>
			/// This is the size a list grows to from an empty array, and the array size the
			/// parameterless constructor starts with.
			/// </summary>
			[NineRays.Obfuscator.NotObfuscateAttribute] public const int DefaultCapacity = 16;
			[NineRays.Obfuscator.NotObfuscateAttribute] public CustomTask[] Items;
			[NineRays.Obfuscator.NotObfuscateAttribute] public int Count;
			[NineRays.Obfuscator.NotObfuscateAttribute] public bool IsUnique;

			public Data() /* M3 */
			{
			}

			public void Validate(Array /*!*/ array, int index) /* M3 */
			{
				if (array == null)
					throw new ArgumentNullException(IUA.L(40765));
				if (array.Rank > 1)
					throw new ArgumentException(IUA.L(127872), IUA.L(40765));
				// Copying an empty list to index 0 succeeds even when the target array has length
				// 0. This check comes before the index checks, which would otherwise reject index
				// 0 against an empty array.
				if (index == 0 && Count == 0)
					return;
				if (index < 0)
					throw new ArgumentOutOfRangeException(IUA.L(127945), (object)index, IUA.L(40641));
				if (index >= array.Length)
					throw new ArgumentException(IUA.L(127966), IUA.L(127945));
				// The target needs room for Count items from index onward. For example, 5 items at
				// index 3 need an array of at least 8.
				if (Count > array.Length - index)
					throw new ArgumentException(IUA.L(128047), IUA.L(40765));
			}

			public void EnsureCapacity(int min) /* M3 */
			{
				// Growth doubles the backing array, or starts at DefaultCapacity when it is empty.
				// When the doubled size is still too small, the requested minimum is used instead.
				// For example, 10 items in 16 slots plus a range of 50 needs 60, which beats 32,
				// so 60 is allocated.
				int capacity = (Items.Length == 0 ? DefaultCapacity : Items.Length * 2);
				if (capacity < min)
					capacity = min;
				Trim(capacity);
			}

			public void Trim(int capacity) /* M3 */
			{
				if (capacity == Items.Length)
					return;
				if (capacity == 0)
				{
					Items = new CustomTask[DefaultCapacity];
					return;
				}
				CustomTask[] items = new CustomTask[capacity];
				// Only the first Count slots are copied, so capacity must be at least Count. The
				// Capacity setter and EnsureCapacity both ensure this before calling Trim.
				Array.Copy(Items, items, Count);
				Items = items;
			} // Trim()

		} // Data

		/// <summary>
		/// The enumerator keeps its own Count snapshot so that changes to the list made during
		/// enumeration can be detected.
		/// </summary>
		[Serializable]
		private sealed class Enumerator : ICustomTaskEnumerator, System.Collections.IEnumerator /* M3 */ {
			private readonly Data /*!*/ _data;
			private int _count;
			private int _index;

			internal Enumerator(Data data) /* M3 */
			{
				// The enumerator holds the Data, not the list, so enumerating a read-only view
				// walks the same storage as its source.
				_data = data;
				_count = data.Count;
				_index = -1;
			}

			public CustomTask Current /* M4 */
			{
				get /* M3 */
				{
					// This throws before the first MoveNext and after MoveNext has returned false.
					if(_index < 0 || _index >= _data.Count)
						throw(new InvalidOperationException(IUA.L(128154)));
					return _data.Items[_index];
		  }
			}

			object System.Collections.IEnumerator.Current
			{
				get {return Current;}
			}

			public bool MoveNext() /* M3 */
			{
				// Modification is detected only through a change in Count. An Add, Insert or
				// Remove invalidates the enumerator, but replacing an item through the indexer
				// does not.
				if (_count != _data.Count)
					throw(new InvalidOperationException(IUA.L(128239)));
				// _count is the Count captured at creation or Reset. With 3 items, the first three
				// calls return true for indexes 0, 1 and 2, and the fourth returns false.
				return ++_index < _count;
			}

			public void Reset() /* M3 */
			{
				_count = _data.Count;
				_index = -1;
			}
		} // Enumerator

		/// <summary>
		/// Reads pass through to the shared Data, and every virtual mutator throws. Remove is not
		/// virtual, but it finds the item and then calls RemoveAt, which throws, so removing a
		/// present item fails too.
		/// </summary>
		private sealed class ReadOnlyList : CustomTaskList {

			public ReadOnlyList(Data data) /* M3 */ : base(data) {
			}
		
			public override int Capacity {
				get {
					return base.Capacity;
				}
				set {
					throw new NotSupportedException(IUA.L(128346));
				}
			}

			public override bool IsFixedSize {
				get {return true;}
			}

			public override bool IsReadOnly {
				get {return true;}
			}

			public override bool IsUnique {
				get {
					return base.IsUnique;
				}
				set {
					throw new NotSupportedException(IUA.L(128346));
				}
			}

			public override CustomTask this[int index] {
				get {
					return base[index];
				}
				set {
					throw new NotSupportedException(IUA.L(128346));
				}
			}
						
			public override int Add(CustomTask value) {
				throw new NotSupportedException(IUA.L(128346));
			}

			public override void AddRange(CustomTaskList collection) {
				throw new NotSupportedException(IUA.L(128346));
			}

			public override void AddRange(CustomTask[] array) {
				throw new NotSupportedException(IUA.L(128346));
			}

			public override void Clear() {
				throw new NotSupportedException(IUA.L(128346));
			}

			public override object Clone() {
				// Cloning a read-only view gives another read-only view, this time over a fresh
				// copy of the data. Later changes to the source therefore do not show up in the
				// clone.
				return new ReadOnlyList(((CustomTaskList)base.Clone())._data);
			}

			public override void Insert(int index, CustomTask value) {
				throw new NotSupportedException(IUA.L(128346));
			}

			public override void RemoveAt(int index) {
				throw new NotSupportedException(IUA.L(128346));
			}
			
			public override void RemoveRange(int index, int count) {
				throw new NotSupportedException(IUA.L(128346));
			}

			public override void Reverse() {
				throw new NotSupportedException(IUA.L(128346));
			}
			
			public override void Reverse(int index, int count) {
				throw new NotSupportedException(IUA.L(128346));
			}

			public override void Sort() {
				throw new NotSupportedException(IUA.L(128346));
			}

			public override void Sort(System.Collections.IComparer comparer) {
				throw new NotSupportedException(IUA.L(128346));
			}

			public override void Sort(int index, int count, System.Collections.IComparer comparer) {
				throw new NotSupportedException(IUA.L(128346));
			}
			
			public override void TrimToSize() {
				throw new NotSupportedException(IUA.L(128346));
			}

		} // --- ReadOnlyList ---
	}
}
