using UA = A.UA;
using System;
using System.Collections;
using System.Security.Permissions;
using Brivelin.PrilaZo;
using Brivelin.CyCore.V2D;
using NineRays.Obfuscator;

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// A strongly typed collection of <see cref="V2DObjectList"/> objects.
	/// </summary>
	[Serializable]
	public class V2DObjectListCollList : IV2DObjectListList, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable
	{
		/// <summary>
		/// Implements a strongly typed wrapper around <see cref="ArrayList.GetEnumerator"/>.
		/// </summary>
		[Serializable]
		private sealed class Enumerator : IV2DObjectListEnumerator, System.Collections.IEnumerator
		{
			/// <summary>
			/// The enumerator reads the shared Data rather than a copied array, so it sees the live
			/// contents of the list, including through a read-only wrapper.
			/// </summary>
			private readonly Data _data;
			private int _count;
			private int _index;

			internal Enumerator(Data data)
			{
				_data = data;
				// The count is captured here so that MoveNext can tell whether items were added or
				// removed during enumeration. Replacing an item through the indexer leaves Count
				// unchanged, so that kind of change is not detected.
				_count = data.Count;
				_index = -1;
			}

            public V2DObjectList Current
			{
				get
				{
					// Before the first MoveNext the index is -1, and after the last one it equals
					// the count, so reading Current in either position throws.
					if (_index < 0 || _index >= _data.Count)
						throw new InvalidOperationException(UA.L(128154));
					return _data.Items[_index];
				}
			}

			object IEnumerator.Current
			{
				get { return Current; }
			}

			public bool MoveNext()
			{
				// Any Add, Insert, Remove or Clear that changes Count after this enumerator was
				// created or reset makes the next MoveNext throw.
				if (_count != _data.Count)
					throw new InvalidOperationException(UA.L(128239));
				// The index is advanced even on the final call, so Current throws once enumeration
				// has finished.
				return (++_index < _count);
			}

			public void Reset()
			{
				// Reset takes a new snapshot of the count, so an enumerator that saw a change can
				// be used again after Reset.
				_count = _data.Count;
				_index = -1;
			}
		}

		[Serializable]
		[NotObfuscate]
		private sealed class Data
		{
			[NotObfuscate]
			public const int DefaultCapacity = 16;

			[NotObfuscate]
			public V2DObjectList[] Items;

			/// <summary>
			/// Only the first Count slots of Items are in use. Slots from Count up to Items.Length
			/// are kept null so that removed items are not held in memory.
			/// </summary>
			[NotObfuscate]
			public int Count;

			[NotObfuscate]
			public bool IsUnique;

			public Data()
			{
			}

			/// <summary>
			/// This method only validates its arguments and copies nothing. The caller does the
			/// copy once every check has passed, so a bad argument throws before anything is
			/// written to the target array.
			/// </summary>
			public void CopyTo(Array array, int arrayIndex)
			{
				if (array == null)
					throw new ArgumentNullException(UA.L(40765));

				if (array.Rank > 1)
					throw new ArgumentException(UA.L(127872), UA.L(40765));

				// An empty list copied to index 0 is accepted even when the target array has
				// length 0, which the next checks would otherwise reject.
				if (arrayIndex == 0 && Count == 0)
					return;

				if (arrayIndex < 0)
					throw new ArgumentOutOfRangeException(UA.L(127945), arrayIndex, UA.L(40641));

				if (arrayIndex >= array.Length)
					throw new ArgumentException(UA.L(127966), UA.L(127945));

				// Example: with 5 items, an array of length 8 and arrayIndex 4, only 4 slots are
				// free, so this throws.
				if (Count > array.Length - arrayIndex)
					throw new ArgumentException(UA.L(128047), UA.L(40765));
			}

			/// <summary>
			/// The new capacity is whichever is larger: double the current length or the requested
			/// size. A zero-length array grows to DefaultCapacity. For example, length 16 needing
			/// 17 becomes 32, and length 16 needing 50 becomes 50.
			/// </summary>
			public void EnsureSufficientCapacity(int value)
			{
				int num = Items.Length == 0 ? DefaultCapacity : Items.Length * 2;
				if (num < value)
					num = value;

				SetCapacity(num);
			}

			public void SetCapacity(int value)
			{
				if (value == Items.Length)
					return;

				// A requested capacity of zero gives a DefaultCapacity array rather than an empty
				// one, so TrimToSize on an empty list leaves 16 slots.
				if (value == 0)
				{
					Items = new V2DObjectList[DefaultCapacity];
					return;
				}

				var list = new V2DObjectList[value];
				// Only the Count items in use are copied, and the remaining slots of the new array
				// start out null.
				Array.Copy(Items, 0, list, 0, Count);
				Items = list;
			}
		}

		[NotObfuscate]
		private readonly Data _data;

		/// <summary>
		/// This constructor is used by the read-only wrapper to share another list's Data instead
		/// of allocating its own.
		/// </summary>
		private V2DObjectListCollList(Data data)
		{
			_data = data;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="V2DObjectListCollList"/> class.
		/// </summary>
		public V2DObjectListCollList()
		{
			_data = new Data();
			_data.Items = new V2DObjectList[Data.DefaultCapacity];
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="V2DObjectListCollList"/> class.
		/// </summary>
		/// <param name="capacity">The number of elements that the new list can initially store.</param>
		public V2DObjectListCollList(int capacity)
		{
			// A capacity of zero is allowed. The first Add then grows the list to DefaultCapacity.
			if (capacity < 0)
				throw new ArgumentOutOfRangeException(UA.L(41131), capacity, UA.L(40641));

			_data = new Data();
			_data.Items = new V2DObjectList[capacity];
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="V2DObjectListCollList"/> class.
		/// </summary>
		/// <param name="collection">The <see cref="V2DObjectListCollList"/> whose elements are copied to the new collection.</param>
		public V2DObjectListCollList(V2DObjectListCollList collection)
		{
			if (collection == null)
				throw new ArgumentNullException(UA.L(35415));

			_data = new Data();
			// The storage is sized to exactly the source count. IsUnique is false on a new list,
			// so AddRange performs no uniqueness checks here, and the source's IsUnique setting is
			// not carried over.
			_data.Items = new V2DObjectList[collection.Count];
			AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="V2DObjectListCollList"/> class.
		/// </summary>
		/// <param name="array">The <see cref="Array"/> whose elements are copied to the new list.</param>
		public V2DObjectListCollList(V2DObjectList[] array)
		{
			if (array == null)
				throw new ArgumentNullException(UA.L(40765));

			_data = new Data();
			// The array is copied element by element into new storage, so later changes to the
			// array do not affect the list.
			_data.Items = new V2DObjectList[array.Length];
			AddRange(array, array.Length);
		}

		/// <summary>
		/// Gets or sets the capacity.
		/// </summary>
		/// <value>The capacity.</value>
		public virtual int Capacity
		{
			get { return _data.Items.Length; }
			set
			{
				// The capacity cannot drop below Count, because that would discard items that are
				// in use.
				if (value < _data.Count)
					throw new ArgumentOutOfRangeException(UA.L(40559), value, UA.L(40576));

				_data.SetCapacity(value);
			}
		}

		/// <summary>
		/// Gets the number of items in the list.
		/// </summary>
		/// <value>The number of items in the list.</value>
		public int Count
		{
			get { return _data.Count; }
		}

		/// <summary>
		/// Returns whether or not the list has a fixed size.
		/// </summary>
		public virtual bool IsFixedSize
		{ get { return false; } }

		/// <summary>
		/// Returns whether or not the list is read-only.
		/// </summary>
		public virtual bool IsReadOnly
		{ get { return false; } }

		/// <summary>
		/// Returns whether or not the list is synchronized.
		/// </summary>
		public bool IsSynchronized
		{ get { return false; } }

		/// <summary>
		/// Gets or sets whether or not the list contains only unique items.
		/// </summary>
		/// <exception cref="InvalidOperationException">When trying to enable uniqueness on a list that contains duplicate items.</exception>
		public virtual bool IsUnique
		{
			get { return _data.IsUnique; }
			set
			{
				// Setting the current value again does nothing, which avoids a full scan when
				// uniqueness is already on.
				if (value == _data.IsUnique)
					return;

				// If we're enabling uniqueness, check that all existing items are in fact unique
				if (value)
					CheckUniqueness();

				// The flag is set only after CheckUniqueness has passed, so a failed attempt
				// leaves uniqueness off.
				_data.IsUnique = value;
			}
		}

		/// <summary>
		/// Gets or sets the item at the specified index.
		/// </summary>
		/// <value>The <see cref="V2DObjectList"/> at the specified index.</value>
		/// <exception cref="ArgumentOutOfRangeException">
		/// When <paramref name="index"/> is less than zero or
		/// when <paramref name="index"/> is greater than or equal to the size of the collection.
		/// </exception>
		/// <exception cref="ArgumentException">When <b>IsUnique</b> is true and <paramref name="value"/> is already in the list.</exception>
		public virtual V2DObjectList this[int index]
		{
			get
			{
				if (index < 0)
					throw new ArgumentOutOfRangeException(UA.L(9338), index, UA.L(40641));
				if (index >= _data.Count)
					throw new ArgumentOutOfRangeException(UA.L(9338), index, UA.L(40698));

				return _data.Items[index];
			}
			set
			{
				if (index < 0)
					throw new ArgumentOutOfRangeException(UA.L(9338), index, UA.L(40641));
				if (index >= _data.Count)
					throw new ArgumentOutOfRangeException(UA.L(9338), index, UA.L(40698));

				// The slot being overwritten is excluded from the check, so assigning an item back
				// to its own index is allowed.
				if (_data.IsUnique)
					CheckUniqueness(value, index);

				_data.Items[index] = value;
			}
		}

		/// <summary>
		/// Gets or sets the item at the specified index.
		/// </summary>
		/// <value>The <see cref="V2DObjectList"/> at the specified index.</value>
		/// <exception cref="ArgumentOutOfRangeException">
		/// When <paramref name="index"/> is less than zero or
		/// when <paramref name="index"/> is greater than or equal to the size of the collection.
		/// </exception>
		/// <exception cref="ArgumentException">When <b>IsUnique</b> is true and <paramref name="value"/> is already in the list.</exception>
		object IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				// A value that is not a V2DObjectList causes the cast to throw
				// InvalidCastException. The same applies to the other IList members below.
				this[index] = (V2DObjectList)value;
			}
		}

		/// <summary>
		/// Gets an object that can be used to synchronize access to the collection.
		/// </summary>
		public object SyncRoot
		{
			get
			{
				// The lock object is the shared Data, so a read-only wrapper and the list it wraps
				// lock on the same object.
				return _data;
			}
		}

		/// <summary>
		/// Adds an item to the end of the list.
		/// </summary>
		/// <param name="value">The <see cref="V2DObjectList"/> to be added to the end
		/// of the list. The value can be <c>null</c>.</param>
		/// <returns>The index at which the value has been added.</returns>
		/// <exception cref="System.InvalidOperationException">When IsUnique is true and value is already in the list.</exception>
		public virtual int Add(V2DObjectList value)
		{
			// The uniqueness check runs before any growth or write, so a rejected value leaves the
			// list unchanged.
			if (_data.IsUnique)
				CheckUniqueness(value);

			int num = _data.Count;
			if (num == _data.Items.Length)
				_data.EnsureSufficientCapacity(num + 1);

			_data.Items[num] = value;
			// This returns the index where the value was placed (the old count) and then
			// increments Count.
			return _data.Count++;
		}

		/// <summary>
		/// Adds an item to the end of the list.
		/// </summary>
		/// <param name="value">An <see cref="Object"/> that represents the <see cref="V2DObjectList"/> to be added to the end
		/// of the list. The value can be <c>null</c>.</param>
		/// <returns>The index at which the value has been added.</returns>
		/// <exception cref="System.InvalidOperationException">When IsUnique is true and value is already in the list.</exception>
		int IList.Add(object value)
		{
			return Add((V2DObjectList)value);
		}

		/// <summary>
		/// Adds the list of objects to the end of the list.
		/// </summary>
		/// <param name="collection">The <see cref="V2DObjectListCollList"/> whose elements should be added to the end of the list.
		/// The collection itself cannot be null, but it can contain elements that are null, if type <c>V2DObjectList</c> is a reference type.</param>
		/// <exception cref="System.InvalidOperationException">When IsUnique is true and a value is already in the list.  Also when IsUnique=true and the parameter contains non-unique values.</exception>
		public virtual void AddRange(V2DObjectListCollList collection)
		{
			if (collection == null)
				throw new ArgumentNullException(UA.L(35415));

			AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Adds the list of objects to the end of the list.
		/// </summary>
		/// <param name="array">The <see cref="Array"/> whose elements should be added to the end of the array.
		/// The array itself cannot be null, but it can contain elements that are null, if type <c>V2DObjectList</c> is a reference type.</param>
		/// <exception cref="System.InvalidOperationException">When IsUnique is true and a value is already in the list.  Also when IsUnique=true and the parameter contains non-unique values.</exception>
		public virtual void AddRange(V2DObjectList[] array)
		{
			if (array == null)
				throw new ArgumentNullException(UA.L(40765));

			AddRange(array, array.Length);
		}

		/// <summary>
		/// Searches a range of elements in the sorted list for an element using the specified comparer and returns the zero-based index of the element.
		/// </summary>
		/// <param name="value">The Object to locate. The value can be <c>null</c>.</param>
		/// <param name="comparer">The IComparer implementation to use when comparing elements, or <c>null</c> to use
		/// the default comparer that is the IComparable implementation of each element.</param>
		/// <returns>The zero-based index of value in the sorted array, if value is found; otherwise, a negative
		/// number, which is the bitwise complement of the index of the next element that is larger
		/// than value or, if there is no larger element, the bitwise complement of Length.</returns>
		/// <remarks>
		/// The elements of the list must already be sorted in increasing value according to the sort order defined
		/// by comparer.
		/// </remarks>
		public int BinarySearch(V2DObjectList value, IComparer comparer)
		{
			// The search covers only the first Count slots, so the unused null slots past Count
			// are never compared.
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}

		/// <summary>
		/// Searches a range of elements in the sorted list for an element using the specified comparer and returns the zero-based index of the element.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to search.</param>
		/// <param name="count">The length of the range to search.</param>
		/// <param name="value">The Object to locate. The value can be <c>null</c>.</param>
		/// <param name="comparer">The IComparer implementation to use when comparing elements, or <c>null</c> to use
		/// the default comparer that is the IComparable implementation of each element.</param>
		/// <returns>The zero-based index of value in the sorted array, if value is found; otherwise, a negative
		/// number, which is the bitwise complement of the index of the next element that is larger
		/// than value or, if there is no larger element, the bitwise complement of Length.</returns>
		/// <remarks>
		/// The elements of the list must already be sorted in increasing value according to the sort order defined
		/// by comparer.
		/// </remarks>
		public int BinarySearch(int index, int count, V2DObjectList value, IComparer comparer)
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException(UA.L(9338), index, UA.L(40641));
			if (count < 0)
				throw new ArgumentOutOfRangeException(UA.L(40835), count, UA.L(40641));
			// Example: with Count 10, index 8 and count 3 would reach slot 11, so this throws.
			if (index + count > _data.Count)
				throw new ArgumentException(UA.L(40846));

			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		/// <summary>
		/// Removes all elements from the list.
		/// </summary>
		public virtual void Clear()
		{
			if (_data.Count == 0)
				return;

			// The used slots are cleared so that their items are no longer referenced. The
			// capacity stays the same.
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}

		/// <summary>
		/// Creates a shallow copy of the list.
		/// </summary>
		/// <returns>A shallow copy of the <see cref="V2DObjectListCollList"/>.</returns>
		public virtual object Clone()
		{
			// The clone gets its own array sized to Count, but it refers to the same V2DObjectList
			// instances. The uniqueness flag is copied along with the items.
			V2DObjectListCollList collection = new V2DObjectListCollList(_data.Count);

			Array.Copy(_data.Items, 0, collection._data.Items, 0, _data.Count);
			collection._data.Count = _data.Count;
			collection._data.IsUnique = _data.IsUnique;

			return collection;
		}

		/// <summary>
		/// Determines whether a value is in the list.
		/// </summary>
		/// <param name="value">The object to locate. The value can be null.</param>
		/// <returns><c>true</c> if value is found in the list; otherwise, <c>false</c>.</returns>
		public bool Contains(V2DObjectList value)
		{
			// If value is not in the list, IndexOf returns -1
			return (IndexOf(value) >= 0);
		}

		/// <summary>
		/// Determines whether a value is in the list.
		/// </summary>
		/// <param name="value">The object to locate. The value can be null.</param>
		/// <returns><c>true</c> if value is found in the list; otherwise, <c>false</c>.</returns>
		bool IList.Contains(object value)
		{
			return Contains((V2DObjectList)value);
		}

		/// <summary>
		/// Creates a deep copy of this list.
		/// </summary>
		/// <returns>A deep copy of this <see cref="V2DObjectListCollList"/>; that is, each object in the list is cloned
        /// rather than just copying the references as in <see cref="ICloneable.Clone"/>.</returns>
		public V2DObjectListCollList Copy()
		{
			int num = _data.Count;
			// The deep copy does not copy IsUnique, so the copy starts with uniqueness off.
			V2DObjectListCollList collection = new V2DObjectListCollList(num);

			V2DObjectList[] srcItems = _data.Items;
			V2DObjectList[] dstItems = collection._data.Items;
			for (int i = 0; i < num; i++)
			{
				// Null entries stay null in the copy, because there is nothing to clone.
				if (srcItems[i] != null)
					dstItems[i] = (V2DObjectList)srcItems[i].Clone();
			}

			collection._data.Count = num;

			return collection;
		}

		/// <summary>
		/// Copies the entire list to a compatible one-dimensional array, starting at the beginning of the target array.
		/// </summary>
		/// <param name="array">The one-dimensional <see cref="Array"/> that is the destination of the elements copied from the list.
		/// The Array must have zero-based indexing.</param>
		/// <exception cref="ArgumentException">
		/// When the number of elements in the source list is greater than the available space
		/// in the destination <paramref name="array"/>.
		/// </exception>
		public void CopyTo(V2DObjectList[] array)
		{
			CopyTo(array, 0);
		}

		/// <summary>
		/// Copies the entire list to a compatible one-dimensional array, starting at the specified index of the target array.
		/// </summary>
		/// <param name="array">The one-dimensional <see cref="Array"/> that is the destination of the elements copied from the list.
		/// The Array must have zero-based indexing.</param>
		/// <param name="arrayIndex">The zero-based index in array at which copying begins.</param>
		/// <exception cref="ArgumentException">
		/// When the number of elements in the source list is greater than the available space from <paramref name="arrayIndex"/>
		/// to the end of the destination <paramref name="array"/>.
		/// </exception>
		public void CopyTo(V2DObjectList[] array, int arrayIndex)
		{
			((ICollection)this).CopyTo(array, arrayIndex);
		}

		/// <summary>
		/// Copies the elements of the list to an <see cref="Array"/>, starting at a particular index.
		/// </summary>
		/// <param name="array">The one-dimensional <see cref="Array"/> that is the destination of the elements copied from list.
		/// The Array must have zero-based indexing.</param>
		/// <param name="arrayIndex">The zero-based index in array at which copying begins.</param>
		/// <exception cref="ArgumentException">
		/// When the number of elements in the source list is greater than the available space from <paramref name="arrayIndex"/>
		/// to the end of the destination <paramref name="array"/>.
		/// </exception>
		void ICollection.CopyTo(Array array, int arrayIndex)
		{
			// The arguments are validated before Array.Copy runs, so that no partial copy happens
			// when they are invalid.
			_data.CopyTo(array, arrayIndex);
			Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}

		/// <summary>
		/// Returns an <see cref="IV2DObjectListEnumerator"/> for the entire <see cref="V2DObjectListCollList"/>.
		/// </summary>
		/// <returns>An <see cref="IV2DObjectListEnumerator"/> for the entire <see cref="V2DObjectListCollList"/>.</returns>
		public IV2DObjectListEnumerator GetEnumerator()
		{
			return new Enumerator(_data);
		}

		/// <summary>
		/// Returns an enumerator that can iterate through the items in a collection.
		/// </summary>
		/// <returns>An <see cref="IEnumerator"/> object that can be used to iterate through the collection.</returns>
		IEnumerator IEnumerable.GetEnumerator()
		{
			return (IEnumerator)GetEnumerator();
		}

		/// <summary>
		/// Returns the zero-based index of the first occurrence of a value in the list.
		/// </summary>
		/// <param name="value">The <see cref="V2DObjectList"/> to locate in the list. The value can be null.</param>
		/// <returns>The zero-based index of the first occurrence of value, if found; otherwise -1.</returns>
		public int IndexOf(V2DObjectList value)
		{
			int count = _data.Count;
			V2DObjectList[] items = _data.Items;
			// Null is matched by a separate loop. Any other value is matched by reference, so
			// uniqueness and Remove treat two equal but distinct instances as different items.
			if (value == null)
			{
				for (int i = 0; i < count; i++)
				{
					if (items[i] == null)
						return i;
				}
				return -1;
			}

			for (int i = 0; i < count; i++)
			{
				if (ReferenceEquals(value, items[i]))
					return i;
			}
			return -1;
		}

		/// <summary>
		/// Returns the zero-based index of the first occurrence of a value in the list.
		/// </summary>
		/// <param name="value">An <see cref="Object"/> that represents the <see cref="V2DObjectList"/> to locate in the list.</param>
		/// <returns>The zero-based index of the first occurrence of value, if found; otherwise -1.</returns>
		int IList.IndexOf(object value)
		{
			return IndexOf((V2DObjectList)value);
		}

		/// <summary>
		/// Inserts an element into the list at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index at which value should be inserted.</param>
		/// <param name="value">The <see cref="V2DObjectList"/> to insert. The value can be null.</param>
		/// <exception cref="ArgumentOutOfRangeException">
		/// When <paramref name="index"/> is less than zero or
		/// when index is greater than the size of the collection.
		/// </exception>
		/// <exception cref="InvalidOperationException">When IsUnique is true and value is already in the list.</exception>
		public virtual void Insert(int index, V2DObjectList value)
		{
            int count = _data.Count;
            if (index < 0)
                throw new ArgumentOutOfRangeException(UA.L(9338), index, UA.L(40641));
            if (index > count)
                throw new ArgumentOutOfRangeException(UA.L(9338), index, UA.L(40776));

			// The uniqueness check comes before growing and shifting, so a rejected value leaves
			// the list unchanged.
			if (_data.IsUnique)
				CheckUniqueness(value);

			if (count == _data.Items.Length)
				_data.EnsureSufficientCapacity(count + 1);

			// Items from index to Count-1 move up by one slot. For example, with Count 4 and index
			// 1, three items shift from slots 1–3 into slots 2–4.
			if (index < count)
				Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);

			_data.Items[index] = value;
			_data.Count++;
		}

		/// <summary>
		/// Inserts an element into the list at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index at which value should be inserted.</param>
		/// <param name="value">An <see cref="Object"/> that represents the <see cref="V2DObjectList"/> to insert. The value can be null.</param>
		/// <exception cref="ArgumentOutOfRangeException">
		/// When <paramref name="index"/> is less than zero or
		/// when index is greater than the size of the collection.
		/// </exception>
		/// <exception cref="InvalidOperationException">When IsUnique is true and value is already in the list.</exception>
		void IList.Insert(int index, object value)
		{
			Insert(index, (V2DObjectList)value);
		}

		/// <summary>
		/// Returns a read-only wrapper for the specified list.
		/// </summary>
		/// <param name="collection">The <see cref="V2DObjectListCollList"/> to wrap.</param>
		/// <returns>A <see cref="V2DObjectListCollList"/> that wraps the original list, and which does not allow modification
        /// of its elements.</returns>
		public static V2DObjectListCollList ReadOnly(V2DObjectListCollList collection)
		{
			if (collection == null)
				throw new ArgumentNullException(UA.L(35415));

			// The wrapper shares this list's Data rather than copying it, so later changes made
			// through the original list are visible through the wrapper.
			return new ReadOnlyListCollList(collection._data);
		}

		/// <summary>
		/// Removes the first occurrence of a specific value from the list.
		/// </summary>
		/// <param name="value">The <see cref="V2DObjectList"/> to remove from the list. The value can be null.</param>
		public void Remove(V2DObjectList value)
		{
			// Only the first occurrence, matched by reference, is removed. A value that is not in
			// the list is ignored without an error.
			int i = IndexOf(value);
			if (i >= 0)
				RemoveAt(i);
		}

		/// <summary>
		/// Removes the first occurrence of a specific value from the list.
		/// </summary>
		/// <param name="value">An <see cref="Object"/> that represents the <see cref="V2DObjectList"/> to remove from the list.</param>
		void IList.Remove(object value)
		{
			Remove((V2DObjectList)value);
		}

		/// <summary>
		/// Removes the element at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index of the element to remove.</param>
		/// <exception cref="ArgumentOutOfRangeException">
		/// When <paramref name="index"/> is less than zero or
		/// when index is equal to or greater than the size of the collection.
		/// </exception>
		public virtual void RemoveAt(int index)
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException(UA.L(9338), index, UA.L(40641));
			if (index >= _data.Count)
				throw new ArgumentOutOfRangeException(UA.L(9338), index, UA.L(40698));

            Data data = _data;
            int count;
            V2DObjectList[] items;
            // Count is decremented first, so it becomes the index of the last used slot. That slot
            // is then cleared after the items above the removed index have moved down.
            count = --data.Count;

			items = _data.Items;
			if (index < count)
				Array.Copy(items, index + 1, items, index, count - index);

			// The freed last slot is set to null so that the removed item is not still referenced.
			items[count] = null;
		}

		/// <summary>
		/// Removes a range of elements from the list.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range of elements to remove.</param>
		/// <param name="count">The number of elements to remove.</param>
		/// <exception cref="ArgumentOutOfRangeException">
		/// When <paramref name="index"/> or <paramref name="count"/> is less than zero.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// When <paramref name="index"/> and <paramref name="count"/> do not denote a valid range of elements in
		/// the list.
		/// </exception>
		public virtual void RemoveRange(int index, int count)
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException(UA.L(9338), index, UA.L(40641));
			if (count < 0)
				throw new ArgumentOutOfRangeException(UA.L(40835), count, UA.L(40641));
			if (index + count > _data.Count)
				throw new ArgumentException(UA.L(40846));

			// A count of zero returns here, after the arguments have been validated.
			if (count == 0)
				return;

			// Example: with Count 10, index 2 and count 3, Count becomes 7. Items in slots 5–9
			// move down into slots 2–6, and slots 7–9 are cleared.
			_data.Count -= count;
			if (index < _data.Count)
				Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);

			Array.Clear(_data.Items, _data.Count, count);
		}

		/// <summary>
		/// Reverses the elements in the entire list.
		/// </summary>
		public virtual void Reverse()
		{
			if (_data.Count > 1)
				Array.Reverse(_data.Items, 0, _data.Count);
		}

		/// <summary>
		/// Reverses the elements in a range of the list.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to reverse.</param>
		/// <param name="count">The number of elements in the range.</param>
		/// <exception cref="ArgumentOutOfRangeException">
		/// When <paramref name="index"/> or <paramref name="count"/> is less than zero.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// When <paramref name="index"/> and <paramref name="count"/> do not denote a valid range of elements in
		/// the list.
		/// </exception>
		public virtual void Reverse(int index, int count)
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException(UA.L(9338), index, UA.L(40641));
			if (count < 0)
				throw new ArgumentOutOfRangeException(UA.L(40835), count, UA.L(40641));
			if (index + count > _data.Count)
				throw new ArgumentException(UA.L(40846));

			// Ranges of zero or one element are left alone, since reversing them would change
			// nothing.
			if (count > 1 && _data.Count > 1)
				Array.Reverse(_data.Items, index, count);
		}

		/// <summary>
		/// Sorts the elements in the entire list using the default <see cref="IComparer"/> implementation.
		/// </summary>
		/// <exception cref="InvalidOperationException">
		/// When the default <see cref="IComparer"/> implementation cannot find an implementation of the <see cref="IComparable"/>
		/// interface for V2DObjectList.
		/// </exception>
		public virtual void Sort()
		{
			if (_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count);
		}

		/// <summary>
		/// Sorts the elements in the entire list using the specified <see cref="IComparer"/>.
		/// </summary>
		/// <param name="comparer">The <see cref="IComparer"/> implementation to use when comparing elements, or <c>null</c>
		/// to use the default <see cref="IComparer"/> implementation.</param>
		/// <exception cref="InvalidOperationException">
		/// When comparer is <c>null</c> and the default <see cref="IComparer"/> implementation cannot find an implementation
		/// of the <see cref="IComparable"/> interface for V2DObjectList.
		/// </exception>
		public virtual void Sort(IComparer comparer)
		{
			if (_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count, comparer);
		}

		/// <summary>
		/// Sorts the elements in a range of elements in the list using the specified comparer.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to sort.</param>
		/// <param name="count">The length of the range to sort.</param>
		/// <param name="comparer">The IComparer implementation to use when comparing elements, or <c>null</c> to use the default comparer
		/// that is the <see cref="IComparable"/> implementation of each element.</param>
		/// <exception cref="ArgumentOutOfRangeException">
		/// When <paramref name="index"/> or <paramref name="count"/> is less than zero.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// When <paramref name="index"/> and <paramref name="count"/> do not specify a valid range in the list.
		/// </exception>
		/// <exception cref="InvalidOperationException">
		/// When comparer is <c>null</c> and the default comparer
		/// cannot find an implementation of the <see cref="IComparable"/> interface for V2DObjectList.
		/// </exception>
		public virtual void Sort(int index, int count, IComparer comparer)
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException(UA.L(9338), index, UA.L(40641));
			if (count < 0)
				throw new ArgumentOutOfRangeException(UA.L(40835), count, UA.L(40641));
			if (index + count > _data.Count)
				throw new ArgumentException(UA.L(40846));

			// As with Reverse, ranges with fewer than two elements are not passed to Array.Sort.
			if (count > 1 && _data.Count > 1)
				Array.Sort(_data.Items, index, count, comparer);
		}

		/// <summary>
		/// Copies the elements of the list to a new <see cref="V2DObjectList"/> array.
		/// </summary>
		/// <returns>A <see cref="V2DObjectList"/> array containing copies of the elements of the <see cref="V2DObjectListCollList"/>.</returns>
		public V2DObjectList[] ToArray()
		{
            V2DObjectList[] array = new V2DObjectList[_data.Count];
			Array.Copy(_data.Items, array, _data.Count);
			return array;
		}

		/// <summary>
		/// Sets the capacity to the actual number of elements in the list.
		/// </summary>
		public virtual void TrimToSize()
		{
			// Trimming an empty list leaves DefaultCapacity slots, because SetCapacity treats zero
			// in a special way.
			_data.SetCapacity(_data.Count);
		}

		/// <summary>
		/// This is the shared path for the constructors and both public AddRange overloads. The
		/// count parameter lets a source list pass its backing array without its unused slots being
		/// copied.
		/// </summary>
		private void AddRange(V2DObjectList[] array, int count)
		{
			if (count == 0)
				return;

			// Each item is checked against what is already in this list and the items before it,
			// before anything is copied, so a rejected range leaves the list unchanged.
			if (_data.IsUnique)
			{
				for (int i = 0; i < count; i++)
				{
					CheckUniqueness(array[i]);
					for (int j = 0; j < i; j++)
						if (ReferenceEquals(array[i], array[j]))
							throw new NotSupportedException(UA.L(41024));
				}
			}

			// Growth goes straight to the required size when doubling would not be enough.
			if (_data.Count + count > _data.Items.Length)
				_data.EnsureSufficientCapacity(_data.Count + count);

			Array.Copy(array, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		}

		private void CheckUniqueness()
		{
            V2DObjectList[] items = _data.Items;
            // Index 0 has no earlier slot, so the loop stops at 1. An item whose first match by
            // reference comes before its own slot is a duplicate.
            for (int i = _data.Count - 1; i > 0; i--)
            {
				if (IndexOf(items[i]) < i)
                    throw new InvalidOperationException(UA.L(40933));
			}
		}

        private void CheckUniqueness(V2DObjectList value)
		{
			if (IndexOf(value) >= 0)
                throw new NotSupportedException(UA.L(41024));
		}

		/// <summary>
		/// This overload is used by the indexer setter. It allows the value to be found at the slot
		/// it is replacing.
		/// </summary>
		private void CheckUniqueness(V2DObjectList value, int index)
		{
            int i = IndexOf(value);
			if (i >= 0 && i != index)
                throw new NotSupportedException(UA.L(41024));
		}

		/// <summary>
		/// The read-only wrapper shares Data with the list it wraps. Every override that would
		/// change contents, order, capacity or uniqueness throws NotSupportedException, while reads
		/// go through to the shared Data.
		/// </summary>
		private sealed class ReadOnlyListCollList : V2DObjectListCollList
		{
			public ReadOnlyListCollList(Data data)
				: base(data)
			{ }

			public override int Capacity
			{
				get { return base.Capacity; }
				set { throw new NotSupportedException(UA.L(128346)); }
			}

			public override bool IsFixedSize
			{ get { return true; } }

			public override bool IsReadOnly
			{ get { return true; } }

			public override bool IsUnique
			{
				get { return base.IsUnique; }
				set { throw new NotSupportedException(UA.L(128346)); }
			}

			public override V2DObjectList this[int index]
			{
				get	{ return base[index]; }
				set	{ throw new NotSupportedException(UA.L(128346)); }
			}

			public override int Add(V2DObjectList value)
			{ throw new NotSupportedException(UA.L(128346)); }

			public override void AddRange(V2DObjectListCollList collection)
			{ throw new NotSupportedException(UA.L(128346)); }

			public override void AddRange(V2DObjectList[] array)
			{ throw new NotSupportedException(UA.L(128346)); }

			public override void Clear()
			{ throw new NotSupportedException(UA.L(128346)); }

			public override object Clone()
			{ return new ReadOnlyListCollList(((V2DObjectListCollList)base.Clone())._data); }

			public override void Insert(int index, V2DObjectList value)
			{ throw new NotSupportedException(UA.L(128346)); }

			public override void RemoveAt(int index)
			{ throw new NotSupportedException(UA.L(128346)); }

			public override void RemoveRange(int index, int count)
			{ throw new NotSupportedException(UA.L(128346)); }

			public override void Reverse()
			{ throw new NotSupportedException(UA.L(128346)); }

			public override void Reverse(int index, int count)
			{ throw new NotSupportedException(UA.L(128346)); }

			public override void Sort()
			{ throw new NotSupportedException(UA.L(128346)); }

			public override void Sort(IComparer comparer)
			{ throw new NotSupportedException(UA.L(128346)); }

			public override void Sort(int index, int count, IComparer comparer)
			{ throw new NotSupportedException(UA.L(128346)); }

			public override void TrimToSize()
			{ throw new NotSupportedException(UA.L(128346)); }
		}
	}
}
