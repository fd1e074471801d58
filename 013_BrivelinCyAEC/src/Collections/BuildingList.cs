using System;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Model;

namespace Brivelin.CyAEC.Collections
{
	/// <summary>
	/// Strongly typed list of <see cref="BBuilding"/> instances.
	/// </summary>
	[Serializable]
	public class BuildingList : IBuildingList, IBuildingCollection, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable, ICloneable
	{
		#region Auto-sizable Array Implementation

		[NineRays.Obfuscator.NotObfuscate, Serializable]
		private sealed class Data
		{
			public const int InitSize = 16;

			[NineRays.Obfuscator.NotObfuscate]
			public BBuilding[] Items;
			[NineRays.Obfuscator.NotObfuscate]
			public int Count;
			[NineRays.Obfuscator.NotObfuscate]
			public bool IsUnique;

			public void ValidateCopyTarget(Array array, int index) {
				if (array == null) {
					throw new BaseArgumentNullException("array");
				}
				if (array.Rank > 1) {
					throw new ArgumentException("items parameter cannot be multidimensional", "array");
				}
				// An empty list copied to index 0 passes even into a zero-length array. Without
				// this early return, the index >= array.Length check would throw for that case.
				if (index == 0 && Count == 0) {
					return;
				}
				if (index < 0) {
					throw new BaseArgumentOutOfRangeException("index", index, "index parameter cannot be negative");
				}
				if (index >= array.Length) {
					throw new ArgumentException("index parameter must be less than the length of the items parameter", "index");
				}
				// Written as a subtraction so that Count plus index is never computed. For
				// example, 5 items at index 3 need an array of length at least 8.
				if (Count > array.Length - index) {
					throw new ArgumentException("items does not have enough capacity to accommodate all elements from index to index + Count", "array");
				}
			}

			public void EnsureCapacity(int size) {
				// Growth doubles the current length, or starts at InitSize from an empty array.
				// When a bulk add needs more, the requested size wins. For example, length 16 with
				// 40 needed gives 40, and length 16 with 17 needed gives 32.
				int newSize = (Items.Length == 0) ? InitSize : Items.Length * 2;

				if (newSize < size) {
					newSize = size;
				}

				SetCapacity(newSize);
			}

			public void SetCapacity(int size) {
				if (size == Items.Length) {
					return;
				}

				// A request for zero still allocates InitSize slots, so TrimToSize on an empty
				// list leaves a capacity of 16, not 0.
				if (size == 0) {
					Items = new BBuilding[InitSize];
					return;
				}

				BBuilding[] items = new BBuilding[size];

				// Only the first Count slots are copied. Callers must never ask for less than
				// Count, which is why the Capacity setter rejects such values first.
				Array.Copy(Items, items, Count);

				Items = items;
			}
		}
		#endregion Auto-sizable Array Implementation

		#region BuildingList Implementation

		[NineRays.Obfuscator.NotObfuscate]
		private readonly Data _data;

		#region Constructors

		/// <summary>
		/// This constructor is used only by the read-only wrapper, so that it can share an existing
		/// Data instance instead of allocating its own.
		/// </summary>
		private BuildingList(Data data)
		{
			_data = data;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BuildingList"/> class.
		/// </summary>
		public BuildingList()
		{
			_data = new Data();
			_data.Items = new BBuilding[Data.InitSize];
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BuildingList"/> class.
		/// </summary>
		/// <param name="capacity">Capacity</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If capacity is negative.
		/// </exception>
		public BuildingList(int capacity)
		{
			if (capacity < 0) {
				throw new BaseArgumentOutOfRangeException("capacity", capacity, "capacity cannot be negative");
			}

			_data = new Data();
			// A capacity of 0 is accepted and gives an empty array. The first Add then grows it to
			// InitSize through EnsureCapacity.
			_data.Items = new BBuilding[capacity];
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BuildingList"/> class.
		/// </summary>
		/// <param name="collection">The collection whose elements are copied to the new list.</param>
		/// <exception cref="BaseArgumentNullException">
		/// If collection is a <see langword="null"/> reference (<see langword="Nothing"/> in Visual Basic).
		/// </exception>
		public BuildingList(BuildingList collection)
		{
			if (collection == null) {
				throw new BaseArgumentNullException("collection");
			}

			_data = new Data();
			// The new array is sized to the source Count, so AddItems fits without growing. A
			// source of zero items gives a zero-length array that grows to InitSize on the first
			// Add.
			_data.Items = new BBuilding[collection.Count];

			AddItems(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BuildingList"/> class.
		/// </summary>
		/// <param name="array">
		/// The array whose elements are copied to the new list.
		/// </param>
		/// <exception cref="BaseArgumentNullException">
		/// If array is a <see langword="null"/> reference (<see langword="Nothing"/> in Visual Basic).
		/// </exception>
		public BuildingList(BBuilding[] array)
		{
			if (array == null) {
				throw new BaseArgumentNullException("array");
			}

			_data = new Data();
			_data.Items = new BBuilding[array.Length];

			AddItems(array, array.Length);
		}
		#endregion Constructors

		/// <summary>
		/// Gets or sets the element capacity, which is the number of items this
		/// <see cref="BuildingList"/> can hold without resizing itself.
		/// </summary>
		/// <value>
		/// The element capacity, which is the number of elements the <see cref="BuildingList"/> can hold without resizing itself.
		/// </value>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If Capacity is less than <see cref="Count"/>.
		/// </exception>
		public virtual int Capacity
		{
			get
			{
				return _data.Items.Length;
			}
			set
			{
				// Values below Count are rejected because SetCapacity would otherwise drop live
				// elements when it copies into a smaller array.
				if (value < _data.Count) {
					throw new BaseArgumentOutOfRangeException("value", value, "Capacity cannot be smaller than the count of items in the list");
				}

				_data.SetCapacity(value);
			}
		}

		/// <summary>
		/// Gets the number of elements actually contains in the <see cref="BuildingList"/>.
		/// </summary>
		/// <value>
		/// The number of elements actually contained in the <see cref="BuildingList"/>.
		/// </value>
		/// <remarks>This is not the size of <see cref="BuildingList"/>, but the number of elements it holds.</remarks>
		public int Count
		{
			get
			{
				return _data.Count;
			}
		}

		/// <summary>
		/// Gets a value indicating whether this <see cref="BuildingList"/> is resized upon addition of new elements or not.
		/// </summary>
		/// <value>
		/// True if this <see cref="BuildingList"/> is fixed-size; otherwise, False.
		/// </value>
		/// <remarks>
		/// Returns <b>False</b> in this implementation.
		/// </remarks>
		public virtual bool IsFixedSize
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether this <see cref="BuildingList"/> is read-only.
		/// </summary>
		/// <value>
		/// True if this <see cref="BuildingList"/> is read-only; otherwise, False.
		/// </value>
		/// <remarks>
		/// Returns <b>False</b> in this implementation.
		/// </remarks>
		public virtual bool IsReadOnly
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether this <see cref="BuildingList"/> is synchronized (thread safe).
		/// </summary>
		/// <value>
		/// True if this <see cref="BuildingList"/> is synchronized; otherwise, False.
		/// </value>
		/// <remarks>
		/// Returns <b>False</b> in this implementation.
		/// </remarks>
		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Controls whether this <see cref="BuildingList"/> allows duplicate elements.
		/// </summary>
		/// <value>
		/// True if the this list allows duplicates; otherwise, False.
		/// </value>
		public virtual bool IsUnique
		{
			get
			{
				return _data.IsUnique;
			}
			set
			{
				if (value == _data.IsUnique) {
					return;
				}

				// Switching uniqueness on scans the existing items first and throws if any
				// reference appears twice, leaving IsUnique false. Switching it off needs no
				// check.
				if (value) {
					CheckNoDuplicates();
				}

				_data.IsUnique = value;
			}
		}

		/// <summary>
		/// Gets or sets the <see cref="BBuilding"/> at the specified index.
		/// </summary>
		/// <value>
		/// The element of type <see cref="BBuilding"/> at the specified index.
		/// </value>
		/// <remarks>
		/// <para>
		/// This property provides the ability to access a specific element in the collection by using the
		/// following syntax: <b>myCollection</b>[<b>index</b>].
		/// </para>
		/// </remarks>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If index is less than zero.
		/// </exception>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If index is equal to or greater than <see cref="Count"/>.
		/// </exception>
		public virtual BBuilding this[int index]
		{
			get
			{
				if (index < 0) {
					throw new BaseArgumentOutOfRangeException("index", index, "index cannot be negative");
				}

				if (index >= _data.Count) {
					throw new BaseArgumentOutOfRangeException("index", index, "index cannot be equal to or greater than Count");
				}

				return _data.Items[index];
			}
			set
			{
				if (index < 0) {
					throw new BaseArgumentOutOfRangeException("index", index, "index cannot be negative");
				}

				if (index >= _data.Count) {
					throw new BaseArgumentOutOfRangeException("index", index, "index cannot be equal to or greater than Count");
				}

				if (_data.IsUnique) {
					// The overload that takes an index is used so that reassigning the same
					// reference to its current position does not count as a duplicate.
					CheckNotContained(value, index);
				}

				_data.Items[index] = value;
			}
		}

		object System.Collections.IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				this[index] = (BBuilding) value;
			}
		}

		/// <summary>
		/// Gets the synchronization root.
		/// </summary>
		/// <value>
		/// Returns the internal storage object, which can be locked to synchronize access to the <see cref="BuildingList"/>.
		/// </value>
		public object SyncRoot
		{
			get
			{
				// The shared Data object is returned. A read-only view over the same list
				// therefore has the same SyncRoot, and locking either one guards both.
				return _data;
			}
		}

		/// <summary>
		/// Adds a <see cref="BBuilding"/> to the end of the <see cref="BuildingList"/>.
		/// </summary>
		/// <param name="value">The <see cref="BBuilding"/> to be added to the end of the <see cref="BuildingList"/>.</param>
		/// <returns>The <see cref="BuildingList"/> index at which the value has been added.</returns>
		public virtual int Add(BBuilding value)
		{
			if (_data.IsUnique) {
				CheckNotContained(value);
			}

			// The value is stored at the old Count and Count is raised afterward, so the index
			// returned is the position the value now occupies.
			int n = _data.Count;

			// The array grows only when it is exactly full. Count never exceeds Items.Length.
			if (n == _data.Items.Length) {
				_data.EnsureCapacity(n + 1);
			}

			_data.Items[n] = value;

			return _data.Count++;
		}

		int System.Collections.IList.Add(object value)
		{
			return Add((BBuilding) value);
		}

		/// <summary>
		/// Adds the elements of a <see cref="BuildingList"/> to the end of this <see cref="BuildingList"/>.
		/// </summary>
		/// <param name="collection">
		/// The <see cref="BuildingList"/> whose elements are to be added at the end of this <see cref="BuildingList"/>.
		/// </param>
		/// <remarks>
		/// The elements are added at the end of this <see cref="BuildingList"/>, in the same order as they were in the
		/// collection, and the size of the collection is increased accordingly if and when required.
		/// </remarks>
		/// <exception cref="BaseArgumentNullException">
		/// If collection is a <see langword="null"/> reference (<see langword="Nothing"/> in Visual Basic).
		/// </exception>
		public virtual void AddRange(BuildingList collection)
		{
			if (collection == null) {
				throw new BaseArgumentNullException("collection");
			}

			AddItems(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Adds the elements of an array to the end of this <see cref="BuildingList"/>.
		/// </summary>
		/// <param name="array">
		/// The array whose elements are to be added at the end of this <see cref="BuildingList"/>.
		/// </param>
		/// <remarks>
		/// The elements are added at the end of this <see cref="BuildingList"/>, in the same order as they were in the
		/// array, and the size of the list is increased accordingly if and when required.
		/// </remarks>
		/// <exception cref="BaseArgumentNullException">
		/// If array is a <see langword="null"/> reference (<see langword="Nothing"/> in Visual Basic).
		/// </exception>
		public virtual void AddRange(BBuilding[] array)
		{
			if (array == null) {
				throw new BaseArgumentNullException("array");
			}

			AddItems(array, array.Length);
		}

		/// <summary>
		/// Searches the sorted list for a specific element using the specified <see cref="IComparer"/>, and
		/// returns the zero-based index of the element.
		/// </summary>
		/// <overloads>
		/// Searches the sorted list for a specific element using the specified <see cref="IComparer"/>, and
		/// returns the zero-based index of the element.
		/// </overloads>
		/// <param name="value">The <see cref="BBuilding"/> object to locate. The value can be a <see langword="null"/> reference.</param>
		/// <param name="comparer">The <see cref="IComparer"/> implementation to use when comparing elements.</param>
		/// <returns>
		/// The zero-based index of the item in the sorted <see cref="BuildingList"/>, if item is found;
		/// otherwise, a negative number that is the bitwise complement of the index of the next element
		/// that is larger than item or, if there is no larger element, the bitwise complement of <see cref="Count"/>.
		/// </returns>
		/// <remarks>
		/// If the elements of the <see cref="BuildingList"/> object are sorted, you can use this
		/// method to find an element, which is faster than searching sequentially.
		/// <para>
		/// This method assumes that the <see cref="BuildingList"/> object is already sorted.
		/// If value is not found, and value is less than one or more elements in the <see cref="BuildingList"/>,
		/// the negative number returned is the bitwise complement of the index of the first element that
		/// is larger than value. If value is not found and value is greater than any of the elements in
		/// the <see cref="BuildingList"/>, the negative number returned is the bitwise complement of the index
		/// of the element plus one.
		/// </para>
		/// </remarks>
		public int BinarySearch(BBuilding value, System.Collections.IComparer comparer)
		{
			// The result follows Array.BinarySearch: a match index, or the bitwise complement of
			// the insertion point. The list must already be sorted by the same comparer.
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}

		/// <summary>
		/// Searches the sorted list for a specific element using the specified <see cref="IComparer"/>, and
		/// returns the zero-based index of the element.
		/// </summary>
		/// <param name="index">The zero-based index of the range to search.</param>
		/// <param name="count">The length of the range to search.</param>
		/// <param name="value">The <see cref="BBuilding"/> object to locate. The value can be a <see langword="null"/> reference.</param>
		/// <param name="comparer">The <see cref="IComparer"/> implementation to use when comparing elements.</param>
		/// <returns>
		/// The zero-based index of the item in the sorted <see cref="BuildingList"/>, if item is found;
		/// otherwise, a negative number that is the bitwise complement of the index of the next element
		/// that is larger than item or, if there is no larger element, the bitwise complement of <see cref="Count"/>.
		/// </returns>
		/// <remarks>
		/// If the elements of the <see cref="BuildingList"/> object are sorted, you can use this
		/// method to find an element, which is faster than searching sequentially.
		/// <para>
		/// This method assumes that the <see cref="BuildingList"/> object is already sorted.
		/// If value is not found, and value is less than one or more elements in the <see cref="BuildingList"/>,
		/// the negative number returned is the bitwise complement of the index of the first element that
		/// is larger than value. If value is not found and value is greater than any of the elements in
		/// the <see cref="BuildingList"/>, the negative number returned is the bitwise complement of the index
		/// of the element plus one.
		/// </para>
		/// </remarks>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If index is less than zero.
		/// </exception>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If count is less than zero.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// If index and count do not denote a valid range in the <see cref="BuildingList"/>.
		/// </exception>
		/// <seealso cref="BinarySearch(BBuilding, IComparer)"/>
		public int BinarySearch(int index, int count, BBuilding value, System.Collections.IComparer comparer)
		{
			if (index < 0) {
				throw new BaseArgumentOutOfRangeException("index", index, "index cannot be negative");
			}

			if (count < 0) {
				throw new BaseArgumentOutOfRangeException("count", count, "count cannot be negative");
			}

			// Callers must pass a range inside the used part of the array. Array.BinarySearch
			// would otherwise accept slots up to the array length, which lie beyond Count.
			if (index + count > _data.Count) {
				throw new ArgumentException("index and count do not denote a valid range of elements");
			}

			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		/// <summary>
		/// Removes all elements from the <see cref="BuildingList"/>.
		/// </summary>
		public virtual void Clear()
		{
			if (_data.Count == 0) {
				return;
			}

			// Only the used slots are cleared. Capacity is kept, so a refilled list does not
			// reallocate.
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}

		/// <summary>
		/// Creates a shallow copy of the <see cref="BuildingList"/> with the <b>same</b> capacity of the original list.
		/// </summary>
		/// <returns>
		/// The cloned object.
		/// </returns>
		/// <remarks>
		/// Shallow copy means only a reference to each object is copied, not the objects themselves.
		/// </remarks>
		public virtual object Clone()
		{
			// The clone's array is sized to Count, not to the source capacity. Element references
			// are shared with the source, not cloned.
			var data = new BuildingList(_data.Count);

			Array.Copy(_data.Items, 0, data._data.Items, 0, _data.Count);

			data._data.Count = _data.Count;
			// The uniqueness flag is carried over directly. The copied items already satisfied it
			// in the source.
			data._data.IsUnique = _data.IsUnique;

			return data;
		}

		/// <summary>
		/// Determines whether the <see cref="BuildingList"/> contains the value.
		/// </summary>
		/// <param name="value">The <see cref="BBuilding"/> to locate in the <see cref="BuildingList"/>.
		/// The value can be a <see langword="null"/> reference.</param>
		/// <returns>
		/// True if the <see cref="BBuilding"/> is	found in the BuildingList; otherwise, False.
		/// </returns>
		public bool Contains(BBuilding value)
		{
			return IndexOf(value) >= 0;
		}

		bool System.Collections.IList.Contains(object value)
		{
			return Contains((BBuilding) value);
		}

		/// <summary>
		/// Copies all of the elements from the <see cref="BuildingList"/> to a new <see cref="BuildingList"/>.
		/// </summary>
		/// <returns>
		/// The copy of the collection.
		/// </returns>
		/// <remarks>Note that each element is cloned.</remarks>
		public BuildingList Copy()
		{
			int n = _data.Count;
			var buildingList = new BuildingList(n);
			BBuilding[] src = _data.Items;
			BBuilding[] dst = buildingList._data.Items;

			// Each non-null element is cloned, while null entries stay null in the copy. IsUnique
			// is not carried over, so the copy allows duplicates.
			for (int i = 0; i < n; ++i) {
				if (src[i] != null) {
					dst[i] = (BBuilding) src[i].Clone();
				}
			}

			buildingList._data.Count = n;

			return buildingList;
		}

		/// <summary>
		/// Copies the entire <see cref="BuildingList"/> to a compatible one-dimensional array,
		/// starting at the beginning of the target array.
		/// </summary>
		/// <param name="array">
		/// The one-dimensional destination array. The array must have zero-based indexing.
		/// </param>
		/// <remarks>
		/// The array must have zero-based indexing, but the BuildingList can have any lower bound value.
		/// This method does not perform any type checking and thus any exception related to wrong array type
		/// occurs at run time (hence, InvalidCastException).
		/// </remarks>
		/// <exception cref="BaseArgumentNullException">
		/// If array is a <see langword="null"/> reference (<see langword="Nothing"/> in Visual Basic).
		/// </exception>
		/// <exception cref="ArgumentException">
		/// If array has one or more dimensions.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// If the number of elements in the source <see cref="BuildingList"/> is
		/// greater than the available space in the destination array.
		/// </exception>
		public void CopyTo(BBuilding[]	 array)
		{
			((System.Collections.ICollection) this).CopyTo(array, 0);
		}

		/// <summary>
		/// Copies the entire <see cref="BuildingList"/> to a compatible one-dimensional array,
		/// starting at the specified index of the target array.
		/// </summary>
		/// <param name="array">
		/// The one-dimensional destination array. The array must have zero-based indexing.
		/// </param>
		/// <param name="arrayIndex">
		/// The zero-based index in destination array at which copying begins.
		/// </param>
		/// <remarks>
		/// The array must have zero-based indexing, but the BuildingList can have any lower bound value.
		/// This method does not perform any type checking and thus any exception related to wrong array type
		/// occurs at run time (hence, InvalidCastException).
		/// </remarks>
		/// <exception cref="BaseArgumentNullException">
		/// If array is a <see langword="null"/> reference (<see langword="Nothing"/> in Visual Basic).
		/// </exception>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If arrayIndex is less than zero.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// If array has one or more dimensions.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// If the number of elements in the source <see cref="BuildingList"/> is
		/// greater than the available space from arrayIndex to the end of the destination array.
		/// </exception>
		public void CopyTo(BBuilding[] array, int arrayIndex)
		{
			((System.Collections.ICollection) this).CopyTo(array, arrayIndex);
		}

		void System.Collections.ICollection.CopyTo(Array array, int index)
		{
			_data.ValidateCopyTarget(array, index);
			// Exactly Count elements are copied. Slots past Count in the internal array never
			// reach the caller.
			Array.Copy(_data.Items, 0, array, index, _data.Count);
		}

		/// <summary>
		/// Returns an enumerator that can iterate through the <see cref="BuildingList"/>.
		/// </summary>
		/// <returns>An <see cref="IEnumerator"/> for the entire <see cref="BuildingList"/>.</returns>
		public IBuildingEnumerator GetEnumerator()
		{
			return new Enumerator(_data);
		}

		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return (System.Collections.IEnumerator)GetEnumerator();
		}

		/// <summary>
		/// Searches for the specified <see cref="BBuilding"/> and returns the zero-based
		/// index of the first occurrence within the entire <see cref="BuildingList"/>.
		/// </summary>
		/// <param name="value">
		/// The <see cref="BBuilding"/> to locate in the <see cref="BuildingList"/>.
		/// The value can be null.
		/// </param>
		/// <returns>
		/// The zero-based index of the first occurrence of item within the entire <see cref="BuildingList"/>,
		/// if found; otherwise, –1.
		/// </returns>
		public int IndexOf(BBuilding value)
		{
			int n = _data.Count;
			BBuilding[] items = _data.Items;

			// Null gets its own pass because a null value would otherwise match the first empty
			// slot in any way other than by reference. Only slots below Count are searched, so
			// cleared slots past the end are never found.
			if (value == null) {
				for (int i = 0; i < n; ++i) {
					if (items[i] == null) {
						return i;
					}
				}

				return -1;
			}

			for (int i = 0; i < n; ++i) {
				// Equality here is reference identity, not Equals. Contains, Remove and all of the
				// uniqueness checks inherit this rule.
				if (ReferenceEquals(value, items[i])) {
					return i;
				}
			}

			return -1;
		}

		int System.Collections.IList.IndexOf(object value)
		{
			return IndexOf((BBuilding) value);
		}

		/// <summary>
		/// Inserts an element into the <see cref="BuildingList"/> at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index at which <paramref ref="value"/> should be inserted.</param>
		/// <param name="value">The <see cref="BBuilding"/> to insert. The value can be a <see langword="null"/> reference.</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If index is less than zero.
		/// </exception>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If index is greater than <see cref="Count"/>.
		/// </exception>
		public virtual void Insert(int index, BBuilding value)
		{
			int n = _data.Count;

			if (index < 0) {
				throw new BaseArgumentOutOfRangeException("index", index, "index cannot be negative");
			}

			if (index > n) {
				throw new BaseArgumentOutOfRangeException("index", index, "index cannot be greater than Count");
			}

			if (_data.IsUnique) {
				CheckNotContained(value);
			}

			// Capacity is ensured before shifting, so there is always one free slot at the end for
			// the elements that move right.
			if (n == _data.Items.Length) {
				_data.EnsureCapacity(n + 1);
			}

			// Appending at index == Count needs no shift. Otherwise the n - index elements from
			// index onward move one place right. For example, with 4 items and index 1, three
			// items move.
			if (index < n) {
				Array.Copy(_data.Items, index, _data.Items, index + 1, n - index);
			}

			_data.Items[index] = value;

			_data.Count++;
		}

		void System.Collections.IList.Insert(int index, object value)
		{
			Insert(index, (BBuilding) value);
		}

		/// <summary>
		/// Returns a read-only wrapper for the specified <see cref="BuildingList"/>.
		/// </summary>
		/// <param name="collection">The <see cref="BuildingList"/> to be wrapped by the readonly wrapper.</param>
		/// <returns>A read-only wrapper around the specified list.</returns>
		/// <example>
		/// <code>
		/// BuildingList buildingListRO = BuildingList.ReadOnly(new BuildingList());
		/// buildingListRO.Add(new BBuilding()); //Throws NotSupportedException since it is read-only (wrapper).
		/// </code>
		/// </example>
		/// <exception cref="BaseArgumentNullException">
		/// if list is a <see langword="null"/> reference (<see langword="Nothing"/> in Visual Basic).
		/// </exception>
		public static BuildingList ReadOnly(BuildingList collection)
		{
			if (collection == null) {
				throw new BaseArgumentNullException("collection");
			}

			// No items are copied here. The returned view and the original share one Data object,
			// and every mutator is overridden in the wrapper to throw NotSupportedException.
			return new ReadOnlyBuildingList(collection._data);
		}

		/// <summary>
		/// Removes the first occurrence of the specified <see cref="BBuilding"/> from this <see cref="BuildingList"/>.
		/// </summary>
		/// <param name="value">
		/// The <see cref="BBuilding"/> to remove from the <see cref="BuildingList"/>.
		/// The value can be a <see langword="null"/> reference.
		/// </param>
		/// <remarks>
		/// If there is no specified <see cref="BBuilding"/> in this list, ordering is not changed
		/// and there is no exception returned.
		/// </remarks>
		public void Remove(BBuilding value)
		{
			int n = IndexOf(value);

			if (n >= 0) {
				RemoveAt(n);
			}
		}

		void System.Collections.IList.Remove(object value)
		{
			Remove((BBuilding) value);
		}

		/// <summary>
		/// Removes the element at the specified index of the <see cref="BuildingList"/>.
		/// </summary>
		/// <param name="index">The zero-based index of the element to remove.</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If index is less than zero.
		/// </exception>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If index is equal to or requater than <see cref="Count"/>.
		/// </exception>
		public virtual void RemoveAt(int index)
		{
			if (index < 0) {
				throw new BaseArgumentOutOfRangeException("index", index, "index cannot be negative");
			}

			if (index >= _data.Count) {
				throw new BaseArgumentOutOfRangeException("index", index, "index cannot be equal to or greater than Count");
			}

			int n;
			BBuilding[] items;

			// Count is lowered first, so n is the index of the last used slot. The tail after
			// index then slides left by one.
			n = --_data.Count;
			items = _data.Items;

			if (index < n) {
				Array.Copy(items, index + 1, items, index, n - index);
			}

			// The vacated last slot is set to null so that the array holds no reference to an
			// element that is no longer in the list.
			items[n] = default(BBuilding);
		}

		/// <summary>
		/// Removes a range of elements from the <see cref="BuildingList"/>.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range of elements to remove.</param>
		/// <param name="count">The number of elements to remove.</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If index is less than zero.
		/// </exception>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If count is less than zero.
		/// </exception>
		/// <exception cref="BaseArgumentException">
		/// If index and count do not denote a valid range of elements in the <see cref="BuildingList"/>.
		/// </exception>
		public virtual void RemoveRange(int index, int count)
		{
			if (index < 0) {
				throw new BaseArgumentOutOfRangeException("index", index, "index cannot be negative");
			}

			if (count < 0) {
				throw new BaseArgumentOutOfRangeException("count", count, "count cannot be negative");
			}

			if (index + count > _data.Count) {
				throw new ArgumentException("index and count do not denote a valid range of elements");
			}

			if (count == 0) {
				return;
			}

			// After lowering Count, the elements after the removed range move left into the gap.
			// For example, with 10 items, index 2 and count 3, Count becomes 7 and items 5..9 move
			// to 2..6.
			_data.Count -= count;

			if (index < _data.Count) {
				Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			}

			// The count slots freed at the end are cleared, so no removed reference stays behind
			// past Count.
			Array.Clear(_data.Items, _data.Count, count);
		}

		/// <summary>
		/// Reverses the order of the elements in the entire <see cref="BuildingList"/>.
		/// </summary>
		public virtual void Reverse()
		{
			if (_data.Count > 1) {
				Array.Reverse(_data.Items, 0, _data.Count);
			}
		}

		/// <summary>
		/// Reverses the order of the elements in the specified range.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to reverse.</param>
		/// <param name="count">The number of elements in the range to reverse.</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If index is less than zero.
		/// </exception>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If count is less than zero.
		/// </exception>
		/// <exception cref="BaseArgumentException">
		/// If index and count do not denote a valid range of elements in the <see cref="BuildingList"/>.
		/// </exception>
		public virtual void Reverse(int index, int count)
		{
			if (index < 0) {
				throw new BaseArgumentOutOfRangeException("index", index, "index cannot be negative");
			}

			if (count < 0) {
				throw new BaseArgumentOutOfRangeException("count", count, "count cannot be negative");
			}

			if (index + count > _data.Count) {
				throw new ArgumentException("index and count do not denote a valid range of elements");
			}

			// Ranges of zero or one element are left as they are.
			if (count > 1 && _data.Count > 1) {
				Array.Reverse(_data.Items, index, count);
			}
		}

		/// <summary>
		/// Sorts the elements in the entire <see cref="BuildingList"/> using the <see cref="IComparable"/> implementation of each element.
		/// </summary>
		/// <overloads>
		/// Sorts the elements in the <see cref="BuildingList"/> using the <see cref="IComparer"/> implementation.
		/// </overloads>
		public virtual void Sort()
		{
			if (_data.Count > 1) {
				// Only the used slots are sorted, so null padding past Count never takes part in
				// comparisons.
				Array.Sort(_data.Items, 0, _data.Count);
			}
		}

		/// <summary>
		/// Sorts the elements in the entire <see cref="BuildingList"/> using the specified comparer.
		/// </summary>
		/// <param name="comparer">The <see cref="IComparer"/> implementation to use when comparing elements, or a <see langword="null"/> reference to use each element's <see cref="IComparable"/> implementation.</param>
		/// <remarks>
		/// This method uses the Array.Sort method to sort the elements.
		/// </remarks>
		public virtual void Sort(System.Collections.IComparer comparer)
		{
			if (_data.Count > 1) {
				Array.Sort(_data.Items, 0, _data.Count, comparer);
			}
		}

		/// <summary>
		/// Sorts the elements in a range of elements in <see cref="BuildingList"/> using the specified <see cref="IComparer"/>.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to sort.</param>
		/// <param name="count">The length of the range to sort.</param>
		/// <param name="comparer">The <see cref="IComparer"/> implementation to use when comparing elements, or a <see langword="null"/> reference to use each element's <see cref="IComparable"/> implementation.</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If index is less than zero.
		/// </exception>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// If count is less than zero.
		/// </exception>
		/// <exception cref="BaseArgumentException">
		/// If index and count do not denote a valid range of elements in the <see cref="BuildingList"/>.
		/// </exception>
		public virtual void Sort(int index, int count, System.Collections.IComparer comparer)
		{
			if (index < 0) {
				throw new BaseArgumentOutOfRangeException("index", index, "index cannot be negative");
			}

			if (count < 0) {
				throw new BaseArgumentOutOfRangeException("count", count, "count cannot be negative");
			}

			if (index + count > _data.Count) {
				throw new ArgumentException("index and count do not denote a valid range of elements");
			}

			// Ranges shorter than two need no sorting. With a null comparer, each element's
			// IComparable implementation is used.
			if (count > 1) {
				if (_data.Count > 1) {
					Array.Sort(_data.Items, index, count, comparer);
				}
			}
		}

		/// <summary>
		/// Copies the elements of the <see cref="BuildingList"/> to a new array.
		/// </summary>
		/// <returns>An array containing copies of the elements of the <see cref="BuildingList"/>.</returns>
		public BBuilding[] ToArray()
		{
			var array = new BBuilding[_data.Count];

			// The result has exactly Count elements, so later changes to the list do not affect
			// it.
			Array.Copy(_data.Items, array, _data.Count);

			return array;
		}

		/// <summary>
		/// Sets the capacity to the actual number of elements in the <see cref="BuildingList"/>.
		/// </summary>	
		public virtual void TrimToSize()
		{
			_data.SetCapacity(_data.Count);
		}
		#endregion BuildingList Implementation

		#region Unique BuildingList Implementation

		/// <summary>
		/// Shared path for the copy constructors and AddRange. The first count entries of items are
		/// appended in their order.
		/// </summary>
		private void AddItems(BBuilding[] items, int count)
		{
			// An empty source changes nothing, and the uniqueness scan is skipped too.
			if (count == 0) {
				return;
			}

			if (_data.IsUnique) {
				for (int i = 0; i < count; ++i) {
					CheckNotContained(items[i]);
					for (int j = 0; j < i; ++j) {
						if (ReferenceEquals(items[i], items[j])) {
							throw new System.NotSupportedException("BuildingList does not allow duplicate items");
						}
					}
				}
			}

			// Growth is requested only when the free tail is too small, and EnsureCapacity then
			// picks the larger of double the length and the exact need.
			if (_data.Count + count > _data.Items.Length) {
				_data.EnsureCapacity(_data.Count + count);
			}

			// Items are appended after the current Count, and Count is raised only after the copy
			// succeeds.
			Array.Copy(items, 0, _data.Items, _data.Count, count);

			_data.Count += count;
		}

		private void CheckNoDuplicates()
		{
			BBuilding[] items = _data.Items;

			// Walking from the last element down, IndexOf returns the first matching position. A
			// result smaller than i means an earlier slot holds the same reference, or another
			// null. Index 0 can never have an earlier match, so the loop stops at 1.
			for (int i = _data.Count - 1; i > 0; --i) {
				// Matching is by reference through IndexOf, so two distinct but equal buildings
				// never count as duplicates here. Two null entries do count.
				if (IndexOf(items[i]) < i) {
					throw new InvalidOperationException("BuildingList contains duplicate items");
				}
			}
		}

		/// <summary>
		/// Throws NotSupportedException rather than InvalidOperationException, so callers can tell
		/// a refused insert from the duplicate check made when IsUnique is switched on.
		/// </summary>
		private void CheckNotContained(BBuilding value)
		{
			if (IndexOf(value) >= 0) {
				throw new System.NotSupportedException("BuildingList does not allow duplicate items");
			}
		}

		private void CheckNotContained(BBuilding value, int index)
		{
			int n = IndexOf(value);

			// The value may already sit at the slot being replaced. Assigning an element back to
			// its own index is allowed, while a match anywhere else is rejected.
			if (n >= 0 && n != index) {
				throw new System.NotSupportedException("BuildingList does not allow duplicate items");
			}
		}
		#endregion Unique BuildingList Implementation

		#region Enumerator

		[Serializable]
		private sealed class Enumerator : IBuildingEnumerator, System.Collections.IEnumerator
		{
			private readonly Data	_data;
			private int					_count;
			private int					_index;

			internal Enumerator(Data data)
			{
				// The enumerator holds the same Data object as the list, so it reads the live
				// Items array, including any new array that EnsureCapacity or SetCapacity swaps
				// in.
				_data = data;
				_count = data.Count;
				_index = -1;
			}

			public BBuilding Current
			{
				get
				{
					// Current checks against the live Count rather than the snapshot. An element
					// removed after MoveNext therefore throws here before MoveNext gets a chance
					// to report the change.
					if (_index < 0 || _index >= _data.Count) {
						throw new InvalidOperationException("Enumerator not positioned within array");
					}

					return _data.Items[_index];
				}
			}

			object System.Collections.IEnumerator.Current
			{
				get
				{
					return Current;
				}
			}

			public bool MoveNext()
			{
				// The list is treated as changed only when its Count differs from the snapshot
				// taken at construction or Reset. A setter call, Sort or Reverse leaves Count
				// alone and is not reported, while Add or Remove is.
				if (_count != _data.Count) {
					throw new InvalidOperationException("Collection modified while enumerating");
				}

				// The index is incremented even past the end, so after the last element Current
				// throws instead of returning a stale slot. With _count 3 the calls return true,
				// true, true, then false.
				return ++_index < _count;
			}

			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			}
		}
		#endregion Enumerator

		#region Read Only Wrapper

		private sealed class ReadOnlyBuildingList : BuildingList
		{
			/// <summary>
			/// The wrapper reuses the wrapped list's Data instance instead of copying it. Changes
			/// made through the original list show through this read-only view.
			/// </summary>
			public ReadOnlyBuildingList(Data data) : base(data)
			{
			}

			/// <summary>
			/// The read-only view reports the same capacity as the list it wraps, but refuses any
			/// change to it.
			/// </summary>
			public override int Capacity
			{
				get
				{
					return base.Capacity;
				}
				set
				{
					throw new System.NotSupportedException("BuildingList is read-only");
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
					throw new System.NotSupportedException("BuildingList is read-only");
				}
			}

			public override BBuilding this[int index]
			{
				get
				{
					return base[index];
				}
				set
				{
					throw new System.NotSupportedException("BuildingList is read-only");
				}
			}

			public override int Add(BBuilding value)
			{
				throw new System.NotSupportedException("BuildingList is read-only");
			}

			public override void AddRange(BuildingList collection)
			{
				throw new System.NotSupportedException("BuildingList is read-only");
			}

			public override void AddRange(BBuilding[] array)
			{
				throw new System.NotSupportedException("BuildingList is read-only");
			}

			public override void Clear()
			{
				throw new System.NotSupportedException("BuildingList is read-only");
			}

			public override object Clone()
			{
				// Cloning a read-only view gives another read-only view, over a fresh Data copy
				// that no longer follows the original list.
				return new ReadOnlyBuildingList(((BuildingList) base.Clone())._data);
			}

			public override void Insert(int index, BBuilding value)
			{
				throw new System.NotSupportedException("BuildingList is read-only");
			}

			public override void RemoveAt(int index)
			{
				throw new System.NotSupportedException("BuildingList is read-only");
			}

			public override void RemoveRange(int index, int count)
			{
				throw new System.NotSupportedException("BuildingList is read-only");
			}

			public override void Reverse()
			{
				throw new System.NotSupportedException("BuildingList is read-only");
			}

			public override void Reverse(int index, int count)
			{
				throw new System.NotSupportedException("BuildingList is read-only");
			}

			public override void Sort()
			{
				throw new System.NotSupportedException("BuildingList is read-only");
			}

			public override void Sort(System.Collections.IComparer comparer)
			{
				throw new System.NotSupportedException("BuildingList is read-only");
			}

			public override void Sort(int index, int count, System.Collections.IComparer comparer)
			{
				throw new System.NotSupportedException("BuildingList is read-only");
			}

			public override void TrimToSize()
			{
				throw new System.NotSupportedException("BuildingList is read-only");
			}
		}
		#endregion Read Only Wrapper
	}
}
