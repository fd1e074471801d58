using System;
using System.Collections;
using NineRays.Obfuscator;

namespace Brivelin.CyGUI.Drawing
{
	/// <summary>
	/// Represents a strongly typed list of objects that can be accessed by index.
	/// Provides methods to search, sort, and manipulate lists.
	/// </summary>
	/// <see cref="System.Collections.IList "/>
	/// <see cref="System.Collections.ICollection "/>
	/// <see cref="System.Collections.IEnumerable "/>
	[Serializable()]
	public class TextVariableList : ITextVariableList, IList
	{
		/// <summary>
		/// Shared backing store for the items, the count and the uniqueness flag. Several list
		/// instances can point at one Data, so a read-only wrapper sees every later change made
		/// through the list it wraps.
		/// </summary>
		[Serializable()]
		[NotObfuscate]
		private sealed class Data
		{
			[NotObfuscate]
			public const int DefaultCapacity = 16;

            [NotObfuscate]
			public TextVariable[] Items;
            [NotObfuscate]
			public int Count;
            [NotObfuscate]
			public bool IsUnique;

			public Data()
			{
			}

			/// <summary>
			/// Only validates the target array and copies nothing. The caller does the copy after
			/// this returns, so every check here must run before any element is written.
			/// </summary>
			public void Copy(Array array, int arrayIndex)
			{
				if (array == null)
				{
                    throw new ArgumentNullException(A.KQ.L(6913));
				}

				if ((array.Rank > 1))
				{
                    throw new ArgumentException(A.KQ.L(56948), A.KQ.L(6913));
				}

				// Copying nothing to index 0 is allowed even when the target array is empty, so it
				// has to return before the index-range checks, which would reject index 0 of a
				// zero-length array.
				if (arrayIndex == 0 && Count == 0)
				{
					return;
				}

				if (arrayIndex < 0)
				{
                    throw new ArgumentOutOfRangeException(A.KQ.L(57021), arrayIndex, A.KQ.L(6768));
				}
				if (arrayIndex >= array.Length)
				{
                    throw new ArgumentException(A.KQ.L(57042), A.KQ.L(57021));
				}
				// The free room after arrayIndex must hold every item, e.g. Count 5 with
				// arrayIndex 8 needs an array of at least 13.
				if (Count > array.Length - arrayIndex)
				{
                    throw new ArgumentException(A.KQ.L(57123), A.KQ.L(6913));
				}
			}

			/// <summary>
			/// Grows by doubling, starting at 16 from an empty array, but never to less than min.
			/// With a Length of 16 and min 40, doubling gives 32, which is too small, so 40 is
			/// used.
			/// </summary>
			public void EnsureMinimumCapacity(int min)
			{
				TextVariable[] items = Items;
				int num = ((items.Length == 0) ? 16 : (items.Length * 2));
				if (num < min)
				{
					num = min;
				}

				Capacity(num);
			}

			public void Capacity(int value)
			{
				if (value == Items.Length)
				{
					return;
				}
				// A requested capacity of zero gives a fresh 16-slot array instead of an empty
				// one. Any existing items are dropped, so this branch is only reached once Count
				// is zero.
				if (value == 0)
				{
					Items = new TextVariable[16];
					return;
				}

				TextVariable[] destinationArray = new TextVariable[value];
				// Only the first Count slots are copied, so the new capacity must not be less than
				// Count. The public Capacity setter checks this before calling here.
				Array.Copy(Items, destinationArray, Count);
				Items = destinationArray;
			}
		}

		/// <summary>
		/// Snapshots Count when created and fails on MoveNext if the shared Count has changed. A
		/// replacement through the indexer keeps the count the same, so it is not detected.
		/// </summary>
		[Serializable()]
		private sealed class Enumerator : ITextVariableEnumerator, IEnumerator
		{
			private readonly Data _data;
			private int _count;
			private int _index;

			internal Enumerator(Data data)
			{
				_data = data;
				_count = data.Count;
				_index = -1;
			}

			public TextVariable Current
			{
				get
				{
					// Current is only valid after MoveNext has returned true and before the
					// enumeration has passed the end.
					if (_index < 0 || _index >= _data.Count)
					{
                        throw new InvalidOperationException(A.KQ.L(57230));
					}

					return _data.Items[_index];
				}
			}

			object IEnumerator.Current
			{
				get
				{
					return Current;
				}
			}

			public bool MoveNext()
			{
				if (_count != _data.Count)
				{
                    throw new InvalidOperationException(A.KQ.L(57315));
				}

				return ++_index < _count;
			}

			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			}
		}

		/// <summary>
		/// View over the same Data as the wrapped list. Every mutator throws, but the reads still
		/// follow changes made through the original list.
		/// </summary>
		private sealed class ReadOnlyTextVariableList : TextVariableList
		{
			// Methods

			public ReadOnlyTextVariableList(Data data)
                : base(data)
			{
			}

			public override void AddRange(TextVariableList collection)
			{
				throw new NotSupportedException(A.KQ.L(57422));
			}

			public override void AddRange(TextVariable[] array)
			{
				throw new NotSupportedException(A.KQ.L(57422));
			}

			public override void Clear()
			{
				throw new NotSupportedException(A.KQ.L(57422));
			}

			/// <summary>
			/// Copies the shared data into a new, separate store first, so the clone is a read-only
			/// snapshot rather than a view that keeps following the original.
			/// </summary>
			public override object Clone()
			{
				return new ReadOnlyTextVariableList(((TextVariableList)base.Clone())._data);
			}

			public override void Insert(int index, TextVariable value)
			{
				throw new NotSupportedException(A.KQ.L(57422));
			}

			public override void RemoveAt(int index)
			{
				throw new NotSupportedException(A.KQ.L(57422));
			}

			public override void RemoveRange(int index, int count)
			{
				throw new NotSupportedException(A.KQ.L(57422));
			}

			public override void Reverse()
			{
				throw new NotSupportedException(A.KQ.L(57422));
			}

			public override void Reverse(int index, int count)
			{
				throw new NotSupportedException(A.KQ.L(57422));
			}

			public override void Sort()
			{
				throw new NotSupportedException(A.KQ.L(57422));
			}

			public override void Sort(IComparer comparer)
			{
				throw new NotSupportedException(A.KQ.L(57422));
			}

			public override void Sort(int index, int count, IComparer comparer)
			{
				throw new NotSupportedException(A.KQ.L(57422));
			}

			public override void TrimToSize()
			{
				throw new NotSupportedException(A.KQ.L(57422));
			}

			// Properties

			public override int Capacity
			{
				get
				{
					return base.Capacity;
				}
				set
				{
                    throw new NotSupportedException(A.KQ.L(57422));
				}
			}

			public override bool IsFixedSize
			{
				get
				{
					return true;
				}
			}

			public override bool IsReadOnly
			{
				get
				{
					return true;
				}
			}

			public override bool IsUnique
			{
				get
				{
					return base.IsUnique;
				}
				set
				{
                    throw new NotSupportedException(A.KQ.L(57422));
				}
			}

			public override TextVariable this[int index]
			{
				get
				{
					return base[index];
				}
				set
				{
                    throw new NotSupportedException(A.KQ.L(57422));
				}
			}

			public override int Add(TextVariable value)
			{
                throw new NotSupportedException(A.KQ.L(57422));
			}
		}

		/// <summary>
		/// Can be shared with read-only wrappers, so changes to its contents show through in every
		/// list that holds it.
		/// </summary>
		[NotObfuscate]
		private readonly Data _data;

		#region Constructors/Destructor

		/// <summary>
		/// for sharing content between two or more lists (voodoo)
		/// </summary>
		/// <param name="data"></param>
		private TextVariableList(Data data)
		{
			_data = data;
		}

		/// <summary>
		/// Initializes a new instance of the TextVariableList class that is empty and has the default initial capacity.
		/// </summary>
		public TextVariableList()
		{
			_data = new Data();
			_data.Items = new TextVariable[16];
		}

		/// <summary>
		/// Initializes a new instance of the TextVariableList class that is empty and has the specified initial capacity.
		/// </summary>
		/// <param name="capacity">The number of elements that the new list can initially store.</param>
		public TextVariableList(int capacity)
		{
			if (capacity < 0)
			{
                throw new ArgumentOutOfRangeException(A.KQ.L(7279), capacity, A.KQ.L(6768));
			}

			_data = new Data();
			_data.Items = new TextVariable[capacity];
		}

		/// <summary>
		/// Initializes a new instance of the TextVariableList class that contains elements copied from the specified collection and has sufficient capacity to accommodate the number of elements copied.
		/// </summary>
		/// <param name="collection">The collection whose elements are copied to the new list.</param>
		public TextVariableList(TextVariableList collection)
		{
			if (collection == null)
			{
                throw new ArgumentNullException(A.KQ.L(6892));
			}

			_data = new Data();
			// Sized exactly to the source count. When the count is zero, AddRangeCore returns at
			// once and the array stays at length zero until the first Add grows it to 16.
			_data.Items = new TextVariable[collection.Count];

			AddRangeCore(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Initializes a new instance of the TextVariableList class that contains elements copied from the specified array and has sufficient capacity to accommodate the number of elements copied.
		/// </summary>
		/// <param name="array">The array whose elements are copied to the new list.</param>
		public TextVariableList(TextVariable[] array)
		{
			if (array == null)
			{
                throw new ArgumentNullException(A.KQ.L(6913));
			}
			_data = new Data();
			_data.Items = new TextVariable[array.Length];

			AddRangeCore(array, array.Length);
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the number of elements that the curr list can contain.
		/// </summary>
		public virtual int Capacity
		{
			get
			{
				return _data.Items.Length;
			}
			set
			{
				// The capacity cannot drop below Count, because the resize copies Count elements
				// into the new array.
				if (value < _data.Count)
				{
                    throw new ArgumentOutOfRangeException(A.KQ.L(6675), value, A.KQ.L(6692));
				}

				_data.Capacity(value);
			}
		}

		/// <summary>
		/// Gets the number of elements actually contained in the curr list.
		/// </summary>
		public int Count
		{
			get
			{
				return _data.Count;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the curr list has a fixed size.
		/// </summary>
		public virtual bool IsFixedSize
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the curr list is read-only.
		/// </summary>
		public virtual bool IsReadOnly
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether access to the curr list is synchronized (thread-safe).
		/// </summary>
		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the curr list doesn't have same elements twice.
		/// Setting this to <b>true</b> throws a <see cref="T:System.InvalidOperationException"/> if the curr list still has equal items.
		/// </summary>
		public virtual bool IsUnique
		{
			get
			{
				return _data.IsUnique;
			}
			set
			{
				if (value == _data.IsUnique)
				{
					return;
				}

				// Turning uniqueness on checks the current contents first. Turning it off needs no
				// check.
				if (value == true)
				{
					ThrowIfNotUnique();
				}
				_data.IsUnique = value;
			}
		}

		/// <summary>
		/// Gets or sets the element at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index of the element to get or set.</param>
		/// <returns>The element at the specified index.</returns>
		public virtual TextVariable this[int index]
		{
			get
			{
				if (index < 0)
				{
                    throw new ArgumentOutOfRangeException(A.KQ.L(6757), index, A.KQ.L(6768));
				}

				if (index >= _data.Count)
				{
                    throw new ArgumentOutOfRangeException(A.KQ.L(6757), index, A.KQ.L(6825));
				}

				return _data.Items[index];
			}
			set
			{
				if (index < 0)
				{
                    throw new ArgumentOutOfRangeException(A.KQ.L(6757), index, A.KQ.L(6768));
				}

				if (index >= _data.Count)
				{
                    throw new ArgumentOutOfRangeException(A.KQ.L(6757), index, A.KQ.L(6825));
				}

				if (_data.IsUnique)
				{
					// Skips the slot being overwritten, so writing an item back to its own
					// position does not count as a duplicate.
					ThrowIfContains(value, index);
				}
				_data.Items[index] = value;
			}
		}

		/// <summary>
		/// Gets or sets the element at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index of the element to get or set.</param>
		/// <returns>The element at the specified index.</returns>
		object IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				this[index] = (TextVariable)value;
			}
		}

		/// <summary>
		/// Gets an object that can be used to synchronize access to the curr list.
		/// </summary>
		public object SyncRoot
		{
			// The shared Data object is the sync root, so a read-only wrapper and the list it
			// wraps lock on the same object.
			get
			{
				return _data;
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// Adds an element to the end of the curr list.
		/// </summary>
		/// <param name="value">The element to be added to the curr list.</param>
		/// <returns>The position in the curr list where the element was inserted.</returns>
		public virtual int Add(TextVariable value)
		{
			if (_data.IsUnique)
			{
				ThrowIfContains(value);
			}

			int count = _data.Count;
			// Grows only when the array is full. Count is incremented after the store, so a failed
			// grow leaves the list unchanged.
			if (count == _data.Items.Length)
			{
				_data.EnsureMinimumCapacity(count + 1);
			}

			_data.Items[count] = value;

			return _data.Count++;
		}

		/// <summary>
		/// Adds an element to the end of the curr list.
		/// </summary>
		/// <param name="value">The element to be added to the curr list.</param>
		/// <returns>The position in the curr list where the element was inserted.</returns>
		int IList.Add(object value)
		{
			return Add((TextVariable)value);
		}

		/// <summary>
		/// Adds the elements of the specified list to the end of the curr list.
		/// </summary>
		/// <param name="collection">The list whose elements should be added to the curr list.</param>
		public virtual void AddRange(TextVariableList collection)
		{
			if (collection == null)
			{
                throw new ArgumentNullException(A.KQ.L(6892));
			}

			AddRangeCore(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Adds the elements of the specified array to the end of the curr list.
		/// </summary>
		/// <param name="array">The array whose elements should be added to the curr list.</param>
		public virtual void AddRange(TextVariable[] array)
		{
			if (array == null)
			{
                throw new ArgumentNullException(A.KQ.L(6913));
			}

			AddRangeCore(array, array.Length);
		}

		/// <summary>
		/// Searches the entire sorted list for an element using the specified comparer and returns the zero-based index of the element.
		/// </summary>
		/// <param name="value">The object to locate. The value can be null.</param>
		/// <param name="comparer">The <see cref="IComparer"/> implementation to use when comparing elements, or null to use the <see cref="Comparer"/>.</param>
		/// <returns>The zero-based index of item in the sorted list, if item is found; otherwise, a negative number that is the bitwise complement of the index of the next element that is larger than item or, if there is no larger element, the bitwise complement of the curr list's Count.</returns>
		/// <seealso cref="M:System.Array.BinarySearch(System.Array,System.Object)">System.Array.BinarySearch</seealso>
		public int BinarySearch(TextVariable value, IComparer comparer)
		{
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}

		/// <summary>
		/// Searches a range of elements in the sorted list for an element using the specified comparer and returns the zero-based index of the element.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to search.</param>
		/// <param name="count">The length of the range to search.</param>
		/// <param name="value">The object to locate. The value can be null.</param>
		/// <param name="comparer">The <see cref="IComparer"/> implementation to use when comparing elements, or null to use the <see cref="Comparer"/>.</param>
		/// <returns>The zero-based index of item in the sorted list, if item is found; otherwise, a negative number that is the bitwise complement of the index of the next element that is larger than item or, if there is no larger element, the bitwise complement of the curr list's Count.</returns>
		/// <seealso cref="M:System.Array.BinarySearch(System.Array,System.Object)">System.Array.BinarySearch</seealso>
		public int BinarySearch(int index, int count, TextVariable value, IComparer comparer)
		{
			if (index < 0)
			{
                throw new ArgumentOutOfRangeException(A.KQ.L(6757), index, A.KQ.L(6768));
			}

			if (count < 0)
			{
                throw new ArgumentOutOfRangeException(A.KQ.L(6924), count, A.KQ.L(6768));
			}

			if (index + count > _data.Count)
			{
                throw new ArgumentException(A.KQ.L(6935));
			}

			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		/// <summary>
		/// Removes all objects from the curr list.
		/// </summary>
		public virtual void Clear()
		{
			if (_data.Count == 0)
			{
				return;
			}

			// Clears the used slots so the list no longer keeps the removed items alive.
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}

		/// <summary>
		/// Creates a shallow copy of the curr list.
		/// </summary>
		/// <returns>A shallow copy of the curr list.</returns>
		public virtual object Clone()
		{
			// The new list's array is sized exactly to Count. A Count of zero gives a zero-length
			// array that grows on the first Add.
			TextVariableList result = new TextVariableList(_data.Count);
			Array.Copy(_data.Items, 0, result._data.Items, 0, _data.Count);
			result._data.Count = _data.Count;
			result._data.IsUnique = _data.IsUnique;
			return result;
		}

		/// <summary>
		/// Determines whether an element is in the curr list.
		/// </summary>
		/// <param name="value">The object to locate. The value can be null.</param>
		/// <returns>true if item is found in the curr list; otherwise, false.</returns>
		public bool Contains(TextVariable value)
		{
			return IndexOf(value) >= 0;
		}

		/// <summary>
		/// Determines whether an element is in the curr list.
		/// </summary>
		/// <param name="value">The object to locate. The value can be null.</param>
		/// <returns>true if item is found in the curr list; otherwise, false.</returns>
		bool IList.Contains(object value)
		{
			return Contains((TextVariable)value);
		}

		/// <summary>
		/// Copies the entire curr list to a compatible one-dimensional array, starting at the beginning of the target array..
		/// </summary>
		/// <param name="array">The one-dimensional array that is the destination of the elements copied from the curr list.The array must have zero-based indexing.</param>
		public void CopyTo(TextVariable[] array)
		{
			((ICollection)this).CopyTo(array, 0);
		}

		/// <summary>
		/// Copies the entire curr list to a compatible one-dimensional array, starting at the specified index of the target array.
		/// </summary>
		/// <param name="array">The one-dimensional array that is the destination of the elements copied from the curr list.The array must have zero-based indexing.</param>
		/// <param name="arrayIndex">The index in array at which copying begins.</param>
		public void CopyTo(TextVariable[] array, int arrayIndex)
		{
			((ICollection)this).CopyTo(array, arrayIndex);
		}

		/// <summary>
		/// Copies the entire curr list to a compatible one-dimensional array, starting at the specified index of the target array.
		/// </summary>
		/// <param name="array">The one-dimensional array that is the destination of the elements copied from the curr list.The array must have zero-based indexing.</param>
		/// <param name="arrayIndex">The zero-based index in array at which copying begins.</param>
		void ICollection.CopyTo(Array array, int arrayIndex)
		{
			_data.Copy(array, arrayIndex);
			// Copies from slot 0 up to Count, never the unused capacity beyond it.
			Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}

		/// <summary>
		/// Returns an enumerator that can iterate through a curr list.
		/// Use this method only to enumerate a list
		/// (for example inside a loop). Otherwise use typed methods to operate on the list.
		/// </summary>
		public ITextVariableEnumerator GetEnumerator()
		{
			return new Enumerator(_data);
		}

		/// <summary>
		/// Returns an enumerator that can iterate through a curr list.
		/// Use this method only to enumerate a list
		/// (for example inside a loop). Otherwise use typed methods to operate on the list.
		/// </summary>
		IEnumerator IEnumerable.GetEnumerator()
		{
			return (IEnumerator) GetEnumerator();
		}

		/// <summary>
		/// Searches for the specified object and returns the zero-based index of the first occurrence within the entire curr list.
		/// </summary>
		/// <param name="value">The object to locate in the curr list. The value can be null.</param>
		/// <returns>The zero-based index of the first occurrence of item within the entire curr list, if found; otherwise, –1.</returns>
		public int IndexOf(TextVariable value)
		{
			int count = _data.Count;
			TextVariable[] items = _data.Items;
			// For a null value, the loop looks for null slots. For any other value, it uses the ==
			// operator, so a TextVariable overload of == decides what counts as equal.
			if (value == null)
			{
				for (int i = 0; i < count; i++)
				{
					if (items[i] == null)
					{
						return i;
					}
				}
				return -1;
			}
			for (int j = 0; j < count; j++)
			{
				if (value == items[j])
				{
					return j;
				}
			}
			return -1;
		}

		/// <summary>
		/// Determines the index of a specific item in the curr list.
		/// </summary>
		/// <param name="value">The object to locate in the curr list.</param>
		/// <returns>The index of item if found in the list; otherwise, -1.</returns>
		int IList.IndexOf(object value)
		{
			return IndexOf((TextVariable)value);
		}

		/// <summary>
		/// Inserts an element into the curr list at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index at which item should be inserted.</param>
		/// <param name="value">The object to insert. The value can be null.</param>
		public virtual void Insert(int index, TextVariable value)
		{
			int count = _data.Count;
			if (index < 0)
			{
                throw new ArgumentOutOfRangeException(A.KQ.L(6757), index, A.KQ.L(6768));
			}

			if (index > count)
			{
                throw new ArgumentOutOfRangeException(A.KQ.L(6757), index, A.KQ.L(7022));
			}

			if (_data.IsUnique)
			{
				ThrowIfContains(value);
			}

			// The capacity is grown before shifting, so shifting the items right by one always has
			// room for the last element.
			if (count == _data.Items.Length)
			{
				_data.EnsureMinimumCapacity(count + 1);
			}

			if (index < count)
			{
				// Array.Copy handles overlapping source and destination ranges, so shifting right
				// within the same array is correct.
				Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
			}

			_data.Items[index] = value;
			_data.Count++;
		}

		/// <summary>
		/// Inserts an element into the curr list at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index at which item should be inserted.</param>
		/// <param name="value">The object to insert. The value can be null.</param>
		void IList.Insert(int index, object value)
		{
			Insert(index, (TextVariable)value);
		}

		/// <summary>
		/// Returns a read-only wrapper for the specified list.
		/// </summary>
		/// <param name="collection">The list to wrap.</param>
		/// <returns>A read-only TextVariableList wrapper around the specified list.</returns>
		public static TextVariableList ReadOnly(TextVariableList collection)
		{
			if (collection == null)
			{
                throw new ArgumentNullException(A.KQ.L(6892));
			}

			// Wraps the same Data rather than a copy, so the result is a live read-only view.
			return new ReadOnlyTextVariableList(collection._data);
		}

		/// <summary>
		/// Removes the first occurence of a specific object from the list.
		/// </summary>
		/// <param name="value">The object to remove from the list.</param>
		public void Remove(TextVariable value)
		{
			int num = IndexOf(value);
			if (num >= 0)
			{
				RemoveAt(num);
			}
		}

		/// <summary>
		/// Removes the first occurence of a specific object from the IList interface.
		/// </summary>
		/// <param name="value">The object to remove from the list.</param>
		void IList.Remove(object value)
		{
			Remove((TextVariable)value);
		}

		/// <summary>
		/// Removes the element at the specified index of the curr list.
		/// </summary>
		/// <param name="index">The zero-based index of the element to remove.</param>
		public virtual void RemoveAt(int index)
		{
			if (index < 0)
			{
                throw new ArgumentOutOfRangeException(A.KQ.L(6757), index, A.KQ.L(6768));
			}

			if (index >= _data.Count)
			{
                throw new ArgumentOutOfRangeException(A.KQ.L(6757), index, A.KQ.L(6825));
			}

			Data data = _data;
			int num;
			TextVariable[] items;
			// Count is decremented first, so num is both the new count and the index of the last
			// old slot. That slot is nulled after the shift.
			int num2 = data.Count - 1;
			data.Count = num2;
			num = num2;
			items = _data.Items;

			// Items after the removed slot move left by one. e.g. count 5 and index 1: num 4, and
			// items 2..4 are copied to 1..3.
			if (index < num)
			{
				Array.Copy(items, index + 1, items, index, num - index);
			}
			items[num] = null;
		}

		/// <summary>
		/// Removes a range of elements from the curr list.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range of elements to remove.</param>
		/// <param name="count">The number of elements to remove.</param>
		public virtual void RemoveRange(int index, int count)
		{
			if (index < 0)
			{
                throw new ArgumentOutOfRangeException(A.KQ.L(6757), index, A.KQ.L(6768));
			}
			if (count < 0)
			{
                throw new ArgumentOutOfRangeException(A.KQ.L(6924), count, A.KQ.L(6768));
			}
			if (index + count > _data.Count)
			{
                throw new ArgumentException(A.KQ.L(6935));
			}

			if (count == 0)
			{
				return;
			}
			// Once the count is reduced, _data.Count - index is the number of trailing items that
			// move left. The vacated tail, count slots long, is then cleared.
			_data.Count -= count;

			if (index < _data.Count)
			{
				Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			}
			Array.Clear(_data.Items, _data.Count, count);
		}

		/// <summary>
		/// Reverses the order of the elements in the entire curr list.
		/// </summary>
		public virtual void Reverse()
		{
			if (_data.Count > 1)
			{
				Array.Reverse(_data.Items, 0, _data.Count);
			}
		}

		/// <summary>
		/// Reverses the order of the elements in the specified range.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to reverse.</param>
		/// <param name="count">The number of elements in the range to reverse.</param>
		public virtual void Reverse(int index, int count)
		{
			if (index < 0)
			{
                throw new ArgumentOutOfRangeException(A.KQ.L(6757), index, A.KQ.L(6768));
			}
			if (count < 0)
			{
                throw new ArgumentOutOfRangeException(A.KQ.L(6924), count, A.KQ.L(6768));
			}
			if (index + count > _data.Count)
			{
                throw new ArgumentException(A.KQ.L(6935));
			}

			if (count <= 1 || _data.Count <= 1)
			{
				return;
			}

			Array.Reverse(_data.Items, index, count);
		}

		/// <summary>
		/// Sorts the elements in the entire curr list using the <see cref="IComparable"/> implementation of each element.
		/// </summary>
		public virtual void Sort()
		{
			if (_data.Count > 1)
			{
				Array.Sort<TextVariable>(_data.Items, 0, _data.Count);
			}
		}

		/// <summary>
		/// Sorts the elements in the entire curr list using the specified comparer.
		/// </summary>
		/// <param name="comparer">The <see cref="IComparer"/> implementation to use when comparing elements, or null to use the <see cref="IComparable"/> implementation of each element.</param>
		public virtual void Sort(IComparer comparer)
		{
			if (_data.Count > 1)
			{
				Array.Sort(_data.Items, 0, _data.Count, comparer);
			}
		}

		/// <summary>
		/// Sorts the elements in a range of elements in curr list using the specified comparer.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to sort.</param>
		/// <param name="count">The length of the range to sort.</param>
		/// <param name="comparer">The <see cref="IComparer"/> implementation to use when comparing elements, or null to use the <see cref="IComparable"/> implementation of each element.</param>
		public virtual void Sort(int index, int count, IComparer comparer)
		{
			if (index < 0)
			{
                throw new ArgumentOutOfRangeException(A.KQ.L(6757), index, A.KQ.L(6768));
			}
			if (count < 0)
			{
                throw new ArgumentOutOfRangeException(A.KQ.L(6924), count, A.KQ.L(6768));
			}
			if (index + count > _data.Count)
			{
                throw new ArgumentException(A.KQ.L(6935));
			}

			if (count <= 1 || _data.Count <= 1)
			{
				return;
			}

			Array.Sort(_data.Items, index, count, comparer);
		}

		/// <summary>
		/// Copies the elements of the curr list to a new array.
		/// </summary>
		/// <returns>An array containing copies of the elements of the curr list.</returns>
		public TextVariable[] ToArray()
		{
			TextVariable[] destinationArray = new TextVariable[_data.Count];
			Array.Copy(_data.Items, destinationArray, _data.Count);
			return destinationArray;
		}

		/// <summary>
		/// Sets the capacity to the actual number of elements in the curr list.
		/// </summary>
		/// <remarks>
		/// <para>By default, a curr list is created with INITIALCAPACITY members. If at some point you have removed a large number
		/// of these members, you may want to call this method in order to save memory space</para>
		/// <para>If you know you will be adding lots of members to the curr list, it might be better to call TrimToSize afterwards, instead
		/// of doubling its capacity when its capacity is not sufficient</para></remarks>
		public virtual void TrimToSize()
		{
			_data.Capacity(_data.Count);
		}

		/// <summary>
		/// Only the first amount slots of toAdd are used, because an inner array of another list
		/// can be longer than its count.
		/// </summary>
		private void AddRangeCore(TextVariable[] toAdd, int amount)
		{
			if (amount == 0)
			{
				return;
			}

			if (_data.IsUnique)
			{
				// Checks each new value against items that are already stored and against the
				// values before it in toAdd.
				for (int i = 0; i < amount; i++)
				{
					ThrowIfContains(toAdd[i]);
					for (int j = 0; j < i; j++)
					{
						if (toAdd[i] == toAdd[j])
						{
							throw new NotSupportedException(A.KQ.L(7172));
						}
					}
				}
			}

			// The grow target is the full resulting count, so at most one reallocation happens per
			// call.
			if (_data.Count + amount > _data.Items.Length)
			{
				_data.EnsureMinimumCapacity(_data.Count + amount);
			}
			Array.Copy(toAdd, 0, _data.Items, _data.Count, amount);
			_data.Count += amount;
		}

		private void ThrowIfNotUnique()
		{
			TextVariable[] items = _data.Items;
			// An item is a duplicate when its first occurrence is earlier than its own index.
			// Index 0 can never be earlier, so the loop stops before it.
			for (int i = _data.Count - 1; i > 0; i--)
			{
				if (IndexOf(items[i]) < i)
				{
                    throw new InvalidOperationException(A.KQ.L(7081));
				}
			}
		}

		private void ThrowIfContains(TextVariable value)
		{
			if (IndexOf(value) >= 0)
			{
                throw new NotSupportedException(A.KQ.L(7172));
			}
		}

		private void ThrowIfContains(TextVariable value, int indexToSkip)
		{
			int num = IndexOf(value);
			if (num >= 0 && num != indexToSkip)
			{
                throw new NotSupportedException(A.KQ.L(7172));
			}
		}

		#endregion
	}
}
