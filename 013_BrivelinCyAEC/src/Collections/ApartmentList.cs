namespace Brivelin.CyAEC.Collections {
	using System;


	/// <summary>
	///    A list of BApartment objects.
	/// </summary>
	[ Serializable() ]
	public class ApartmentList : IApartmentList, IApartmentCollection, System.Collections.IList, System.ICloneable {

		#region Private  Methods

		/// <summary>
		/// This holds the storage and count. It is kept separate so a read-only wrapper can share
		/// it with the list it wraps.
		/// </summary>
		[ Serializable() ]
		[NineRays.Obfuscator.NotObfuscate()]
		private sealed class Data {
			#region Constants
			[NineRays.Obfuscator.NotObfuscate()]
			public const int DefaultCapacity = 16;
			#endregion
			#region Private Fields
			[NineRays.Obfuscator.NotObfuscate()]
			public int Count = 0;
			[NineRays.Obfuscator.NotObfuscate()]
			public bool IsUnique = false;
			[NineRays.Obfuscator.NotObfuscate()]
			public Brivelin.CyAEC.Model.BApartment[] Items;
			#endregion
			public Data() {
			}
			/// <summary>
			/// This validates the target of a CopyTo before any items are copied.
			/// </summary>
			public void CheckRange(System.Array array, int index) {
				if (array == null) {
					throw new Brivelin.PrilaZo.BaseArgumentNullException("array");
				}
				if (array.Rank > 1) {
					throw new System.ArgumentException("Multidimesional arrays are not supported", "array");
				}
				// Copying an empty list to index 0 is allowed even when the destination array has
				// length 0. Any other index still has to lie inside the array.
				if (index == 0) {
					if (Count == 0) {
						return;
					}
				}
				if (index < 0) {
					throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, "< 0");
				}
				if (index >= array.Length) {
					throw new System.ArgumentException("index must be < array.Length", "index");
				}
				// The destination must hold all Count items starting at index. For example, 5
				// items into an array of length 8 need index <= 3.
				if (Count > array.Length - index) {
					throw new System.ArgumentException("Destination array is too small to copy all the items to", "array");
				}
			}
			/// <summary>
			/// Callers pass the minimum number of slots they need.
			/// </summary>
			public void CheckCapacity(int value) {
				// Growth doubles the current length, or starts at DefaultCapacity when the array
				// is empty, but never gives less than the requested size. For example, a length of
				// 16 needing 17 gives 32, and a length of 4 needing 20 gives 20.
				int n = (Items.Length == 0) ? DefaultCapacity : Items.Length * 2;
				if (n < value) {
					n = value;
				}
				Capacity = n;
			}
			public int Capacity {
				set {
					if (value == Items.Length) {
						return;
					}
					// A requested capacity of zero gives a DefaultCapacity array instead of an
					// empty one, so TrimToSize on an empty list leaves room for 16 items.
					if (value == 0) {
						Items = new Model.BApartment[DefaultCapacity];
						return;
					}
					Model.BApartment[] items = new Model.BApartment[value];
					// Only the first Count items are carried over. Callers must never ask for less
					// than Count, which the public Capacity setter enforces.
					System.Array.Copy(Items, items, Count);
					Items = items;
				} // Capacity
			}
		} // class Data
		#endregion

		#region  Data Members

		[NineRays.Obfuscator.NotObfuscate()]
		private readonly Data _data;

		#endregion

		#region  Constructors


		/// <summary>
		/// This is used only by the read-only wrapper, which shares the given Data rather than
		/// owning a new one.
		/// </summary>
		private ApartmentList(Data list) {
			_data = list;
		}
		/// <summary>
		///    Construct an empty ApartmentList.
		/// </summary>
		public ApartmentList() {
			_data = new Data();
			_data.Items = new Model.BApartment[16];
		}

		/// <summary>
		///    Construct an empty ApartmentList with capacity.
		/// </summary>
		public ApartmentList(int capacity) {
			if (capacity < 0) {
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("capacity", capacity, ">=0");
			}
			_data = new Data();
			// A capacity of zero is accepted here and gives an empty array, which the first Add
			// grows to DefaultCapacity.
			_data.Items = new Model.BApartment[capacity];
		}

		/// <summary>
		///    Construct an ApartmentList that contains elements copied from another list.
		/// </summary>
		public ApartmentList(ApartmentList collection) {
			if (collection == null) {
				throw new Brivelin.PrilaZo.BaseArgumentNullException("collection");
			}
			_data = new Data();
			// The array is sized to the source count. When that count is zero, the first Add grows
			// it to DefaultCapacity.
			_data.Items = new Model.BApartment[collection.Count];
			AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		///    Construct an ApartmentList that contains elements copied from an array.
		/// </summary>
		public ApartmentList(Model.BApartment[] array) {
			if (array == null) {
				throw new Brivelin.PrilaZo.BaseArgumentNullException("array");
			}
			_data = new Data();
			_data.Items = new Model.BApartment[array.Length];
			AddRange(array, array.Length);
		}

		#endregion

		#region ICollection

		/// <summary>
		///    Get the number of elements actually contained in the ApartmentList.
		/// </summary>
		public int Count {
			get {
				return _data.Count;
			}
		}

		/// <summary>
		///    Copy the entire ApartmentList to a one-dimensional
		///    BApartment array.
		/// </summary>
		/// <param name="array">The one-dimensional BApartment array to copy to.</param>
		public void CopyTo(Model.BApartment[] array) {
			CopyTo(array, 0);
		}

		/// <summary>
		///    Copy the entire ApartmentList to a one-dimensional
		///    BApartment array, starting at the specified index of the target array.
		/// </summary>
		/// <param name="array">The one-dimensional BApartment array to copy to.</param>
		/// <param name="arrayIndex">The zero-based relative index in array where copying begins.</param>
		public void CopyTo(Model.BApartment[] array, int arrayIndex) {
			((System.Collections.ICollection)this).CopyTo(array, arrayIndex);
		}
		/// <summary>
		/// Both typed CopyTo overloads end up here, so the range check covers all of them.
		/// </summary>
		void System.Collections.ICollection.CopyTo(System.Array array, int arrayIndex) {
			_data.CheckRange(array, arrayIndex);
			Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}
		/// <summary>
		///    Gets a value indicating whether access to the ApartmentList is synchronized (thread-safe).
		/// </summary>
		public bool IsSynchronized {
			get {
				return false;
			}
		}

		/// <summary>
		///    Gets an object that can be used to synchronize access to the ApartmentList.
		/// </summary>
		public object SyncRoot {
			// The shared Data object serves as the lock, so a read-only wrapper and the list it
			// wraps synchronise on the same object.
			get {
				return _data;
			}
		}

		#endregion

		#region IList

		/// <summary>
		/// Passing a value that is not a BApartment to this or any of the following object-based
		/// members throws InvalidCastException from the cast.
		/// </summary>
		object System.Collections.IList.this[int index] {
			get {
				return this[index];
			}
			set {
				this[index] = (Model.BApartment)value;
			}
		}

		/// <summary>
		///    Copies the elements of an array to the end of the ApartmentList.
		/// </summary>
		/// <param name="collection">
		///    The array whose elements are to be added to the end of the ApartmentList.
		/// </param>
		public virtual void AddRange(ApartmentList collection) {
			if (collection == null) {
				throw new Brivelin.PrilaZo.BaseArgumentNullException("collection");
			}
			AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		///    Copies the elements of an array to the end of the ApartmentList.
		/// </summary>
		/// <param name="array">
		///    The array whose elements are to be added to the end of the ApartmentList.
		/// </param>
		public virtual void AddRange(Model.BApartment[] array) {
			if (array == null) {
				throw new Brivelin.PrilaZo.BaseArgumentNullException("array");
			}
			AddRange(array, array.Length);
		}


		/// <summary>
		///    Searches a section of the ApartmentList for a given element using a binary search
		///    algorithm.
		/// </summary>
		/// <param name="value">The Object value to locate. The value can be null.</param>
		/// <param name="comparer">The IComparer implementation to use when comparing elements.</param>
		/// <returns>
		///    The zero-based index of value in the sorted ApartmentList,
		///    if value is found; otherwise, a negative number, which is the bitwise
		///    complement of the index where value would be inserted.
		/// </returns>
		public int BinarySearch(Model.BApartment value, System.Collections.IComparer comparer) {
			// The result is meaningful only if the first Count items are already sorted with the
			// same comparer.
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}

		/// <summary>
		///    Searches a range of elements in the sorted ApartmentList for an element using
		///    the specified comparer and returns the zero-based index of the element.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to search.</param>
		/// <param name="count">The length of the range to search.</param>
		/// <param name="value">The Object value to locate. The value can be null.</param>
		/// <param name="comparer">The IComparer implementation to use when comparing elements.</param>
		/// <returns>
		///    The zero-based index of value in the sorted ApartmentList,
		///    if value is found; otherwise, a negative number, which is the bitwise
		///    complement of the index where value would be inserted.
		/// </returns>
		public int BinarySearch(int index, int count, Model.BApartment value, System.Collections.IComparer comparer) {
			if (index < 0) {
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, ">=0");
			}
			if (count < 0) {
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("count", count, ">=0");
			}
			// The range must lie within Count, not within the array's capacity. For example, with
			// 5 items, index 3 and count 2 is allowed, but index 3 and count 3 throws.
			if (index + count > _data.Count) {
				throw new System.ArgumentException("Array index out of range");
			}
			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		/// <summary>
		///    Removes all elements from the ApartmentList.
		/// </summary>
		public virtual void Clear() {
			if (_data.Count == 0) {
				return;
			}
			// Only the used slots are cleared. The capacity is kept for reuse.
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}


		/// <summary>
		///    Creates a shallow copy of the ApartmentList.
		/// </summary>
		public virtual object Clone() {
			// This is a shallow copy, so both lists reference the same BApartment objects. The
			// uniqueness setting is carried over as well.
			ApartmentList L = new ApartmentList(_data.Count);
			Array.Copy(_data.Items, 0, L._data.Items, 0, _data.Count);
			L._data.Count = _data.Count;
			L._data.IsUnique = _data.IsUnique;
			return L;
		}

		/// <summary> Create a new list of (deep) copies of this list.  All contained objects
		/// are cloned using Clone() method found in ICloneable.
		/// </summary>
		public ApartmentList Copy() {
			// Each non-null item is cloned, and null slots stay null. The copy does not inherit
			// IsUnique.
			int count = _data.Count;
			ApartmentList newCopy = new ApartmentList(count);
			Brivelin.CyAEC.Model.BApartment[] contents = _data.Items;
			Brivelin.CyAEC.Model.BApartment[] newContents = newCopy._data.Items;
			for (int i = 0; i < count; ++i) {
				if (contents[i] != null) {
					newContents[i] = (Model.BApartment)contents[i].Clone();
				}
			}
			newCopy._data.Count = count;
			return newCopy;
		}

		/// <summary>
		///    Determines whether an element is in the ApartmentList.
		/// </summary>
		/// <param name="value">The Object value to locate in the ApartmentList.
		///    The value can be a null reference (Nothing in Visual Basic).</param>
		/// <returns>
		///    true if value is found in the ApartmentList;
		///    otherwise, false.
		/// </returns>
		public bool Contains(Brivelin.CyAEC.Model.BApartment value) {
			return IndexOf(value) >= 0;
		}
		bool System.Collections.IList.Contains(object value) {
			return Contains((Model.BApartment)value);
		}

		/// <summary>
		///    Returns the zero-based index of the first occurrence of a value in the
		///    ApartmentList or in a portion of it.
		/// </summary>
		/// <param name="value">
		///    The Object instance to locate in the ApartmentList.
		///    A null reference (Nothing in Visual Basic) is a valid value.
		/// </param>
		/// <returns>
		///    The zero-based index of the first occurrence of value within
		///    the range of elements in the ApartmentList that starts at index
		///    and contains count number of elements, if found; otherwise, -1.
		/// </returns>
		public int IndexOf(Model.BApartment value) {
			int count = _data.Count;
			Brivelin.CyAEC.Model.BApartment[] items = _data.Items;
			// Null is searched for separately, so a null value matches the first null slot within
			// Count.
			if (value == null) {
				for (int i = 0; i < count; ++i) {
					if (items[i] == null) {
						return i;
					}
				}
				return -1;
			}
			for (int i = 0; i < count; ++i) {
				// Items are matched by the == operator on BApartment, not by Equals. This is the
				// matching rule used by Contains, Remove and every uniqueness check.
				if (value == (items[i])) {
					return i;
				}
			}
			return -1;
		}
		int System.Collections.IList.IndexOf(object value) {
			return IndexOf((Model.BApartment)value);
		}


		/// <summary>
		///    Inserts an element into the ApartmentList at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index at which value should be inserted.</param>
		/// <param name="value">
		///    The Object to insert into the ApartmentList.
		///    A null reference (Nothing in Visual Basic) is a valid value.
		/// </param>
		public virtual void Insert(int index, Brivelin.CyAEC.Model.BApartment value) {
			int n = _data.Count;
			if (index < 0) {
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, ">=0");
			}
			if (index > n) {
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, "<=Count");
			}
			// The uniqueness check runs before anything is changed, so a rejected insert leaves
			// the list untouched.
			if (_data.IsUnique) { // check if insert
				CheckUnique(value);
			}
			// Growth happens before the shift so that there is room for the item moved into slot
			// n.
			if (n == _data.Items.Length) {
				_data.CheckCapacity(n + 1);
			}
			if (index < n) {
				// Items from index onward move up by one. Inserting at index == Count simply
				// appends.
				Array.Copy(_data.Items, index, _data.Items, index + 1, n - index);
			}
			_data.Items[index] = value;
			_data.Count++;
		}
		void System.Collections.IList.Insert(int index, object value) {
			Insert(index, (Model.BApartment)value);
		}

		/// <summary>
		///    Returns a read-only IList wrapper for the specified
		///    ApartmentList.
		/// </summary>
		/// <param name="collection">The ApartmentList to wrap.</param>
		/// <returns>A read-only IList wrapper around collection.</returns>
		public static ApartmentList ReadOnly(ApartmentList collection) {
			if (collection == null) {
				throw new Brivelin.PrilaZo.BaseArgumentNullException("collection");
			}
			// The wrapper shares this list's Data instead of copying it. Later changes made
			// through the original list are therefore visible through the read-only view, and both
			// report the same SyncRoot.
			return new ReadOnlyList(collection._data);
		}

		/// <summary>
		///    Removes the first occurrence of the specified value from the
		///    ApartmentList.
		/// </summary>
		/// <param name="value">
		///    The Object value to remove from the ApartmentList.
		///    A null reference (Nothing in Visual Basic) is a valid value.
		/// </param>
		public void Remove(Brivelin.CyAEC.Model.BApartment value) {
			int index = IndexOf(value);
			if (index >= 0) {
				RemoveAt(index);
			}
		}
		void System.Collections.IList.Remove(object value) {
			Remove((Model.BApartment) value);
		}

		/// <summary>
		///    Removes the element at the specified index of the ApartmentList.
		/// </summary>
		/// <param name="index">The zero-based index of the element to remove.</param>
		public virtual void RemoveAt(int index) {
			if (index < 0) {
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, ">=0");
			}
			if (index >= _data.Count) {
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, "<Count");
			}
			int n;
			Brivelin.CyAEC.Model.BApartment[] items;
			// The count is decremented before the shift, so n is both the new count and the index
			// of the slot that becomes free. For example, removing index 1 from 4 items gives n =
			// 3, moves items 2 and 3 down into slots 1 and 2, then clears slot 3.
			n = --_data.Count;
			items = _data.Items;
			if (index < n) {
				Array.Copy(items, index + 1, items, index, n - index);
			}
			// The freed trailing slot is cleared so the array never holds a reference beyond
			// Count.
			items[n] = null;
		}


		/// <summary>
		///    Removes a range of elements from the ApartmentList.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range of elements to remove.</param>
		/// <param name="count">The number of elements to remove.</param>
		public virtual void RemoveRange(int index, int count) {
			if (index < 0) {
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, ">=0");
			}
			if (count < 0) {
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("count", count, ">=0");
			}
			if (index + count > _data.Count) {
				throw new System.ArgumentException("Array index out of range");
			}
			if (count == 0) {
				return;
			}

			// The count is reduced first, so _data.Count - index is the number of tail items to
			// move. For example, with 10 items, index 2 and count 3, the count becomes 7 and items
			// 5..9 move down into slots 2..6.
			_data.Count -= count;
			if (index < _data.Count) {
				System.Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			}
			// This clears the count vacated slots that now lie past the new Count.
			System.Array.Clear(_data.Items, _data.Count, count);
		}


		/// <summary>
		///    Reverse the ApartmentList in place.
		/// </summary>
		public virtual void Reverse() {
			if (_data.Count > 1) {
				System.Array.Reverse(_data.Items, 0, _data.Count);
			}
		}

		/// <summary>
		///    Reverse a range of the ApartmentList.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to reverse.</param>
		/// <param name="count">The number of elements in the range to reverse.</param>
		public virtual void Reverse(int index, int count) {
			if (index < 0) {
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, ">=0");
			}
			if (count < 0) {
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("count", count, ">=0");
			}
			if (index + count > _data.Count) {
				throw new System.ArgumentException("Array index out of range");
			}
			// Ranges of zero or one items are left alone because reversing them changes nothing.
			if (count > 1) {
				if (_data.Count > 1) {
					System.Array.Reverse(_data.Items, index, count);
				}
			}
		}


		/// <summary>
		///    Sorts the elements in the entire the ApartmentList.
		/// </summary>
		public virtual void Sort() {
			if (_data.Count > 1) {
				// This uses the items' own IComparable ordering, so every non-null item must
				// implement it.
				System.Array.Sort(_data.Items, 0, _data.Count);
			}
		}


		/// <summary>
		///    Sorts the elements in the entire the ApartmentList using
		///    the specified comparer.
		/// </summary>
		/// <param name="comparer">
		///    The IComparer implementation to use when comparing elements.
		/// </param>
		///  <seealso cref="System.Collections.CaseInsensitiveComparer"/>
		public virtual void Sort(System.Collections.IComparer comparer) {
			if (_data.Count > 1) {
				System.Array.Sort(_data.Items, 0, _data.Count, comparer);
			}
		}


		/// <summary>
		///    Sorts the elements in a range of elements in
		///    the ApartmentList using the specified comparer.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to sort.</param>
		/// <param name="count">The length of the range to sort.</param>
		/// <param name="comparer">
		///    The IComparer implementation to use when comparing elements.
		/// </param>
		/// <seealso cref="System.Collections.CaseInsensitiveComparer"/>
		public virtual void Sort(int index, int count, System.Collections.IComparer comparer) {
			if (index < 0) {
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, ">=0");
			}
			if (count < 0) {
				throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("count", count, ">=0");
			}
			if (index + count > _data.Count) {
				throw new System.ArgumentException("Array index out of range");
			}
			if (count > 1) {
				if (_data.Count > 1) {
					System.Array.Sort(_data.Items, index, count, comparer);
				}
			}
		}


		/// <summary>
		///    Copies the elements of the ApartmentList to a new array.
		/// </summary>
		/// <returns>An array containing copies of the elements of the ApartmentList.</returns>
		public Model.BApartment[] ToArray() {
			Model.BApartment[] items = new Model.BApartment[_data.Count];
			Array.Copy(_data.Items, items, _data.Count);
			return items;
		}


		/// <summary>
		///    Sets the capacity to the actual number of elements in the ApartmentList.
		/// </summary>
		/// <seealso cref="Capacity"/>
		public virtual void TrimToSize() {
			_data.Capacity = _data.Count;
		}


		/// <summary>
		///    Gets the total number of elements the internal data structure can hold without resizing.
		/// </summary>
		/// <seealso cref="TrimToSize"/>
		public virtual int Capacity {
			get {
				return _data.Items.Length;
			}
			set {
				// The capacity may not drop below Count, so no items can be cut off. Setting it to
				// the current length does nothing.
				if (value < _data.Count) {
					throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("value", value, "0..Count-1");
				}
				_data.Capacity = value;
			}
		}


		/// <summary>
		///    Return the collction as a read-only collection.
		/// </summary>
		public virtual bool IsReadOnly { get { return false; } }
		/// <summary>
		///    Indicates that the collection is a fixed length collection.
		/// </summary>
		public virtual bool IsFixedSize { get { return false; } }
		/// <summary>
		/// Indicates whether the collection can contain only unique values.
		/// If true, only unique values can be added to, or edited in, the collection. 
		/// When false the normal Capacity applies.
		///	If a collection that is currently marked as being unique
		///	is changed from unique to non-unique, the values currently
		///	in the collection are checked for uniqueness. 
		/// If the values contained in the collection at that time are not
		///	currently unique, an exception is thrown and the collection
		/// is left unchanged.
		/// </summary>
		public virtual bool IsUnique {
			get {
				return _data.IsUnique;
			}
			set {
				if (value == _data.IsUnique) {
					return;
				}
				if (value) {
					// Uniqueness is checked only when switching it on. If duplicates exist, an
					// exception is thrown and the flag is left unchanged. Switching it off needs
					// no check.
					CheckUnique(); // make sure boundary condition
				}
				_data.IsUnique = value;
			}
		}


		/// <summary>
		///    Gets or sets the element at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index of the element to get or set.</param>
		public virtual Model.BApartment this[int index] {
			get {
				if (index < 0) {
					throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, ">=0");
				}
				if (index >= _data.Count) {
					throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, "<Count");
				}
				return _data.Items[index];
			}
			set {
				if (index < 0) {
					throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, ">=0");
				}
				if (index >= _data.Count) {
					throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, "<Count");
				}
				if (_data.IsUnique) { // adding check if set
					CheckUnique(value, index);
				}
				_data.Items[index] = value;
			}
		}

		/// <summary>
		///    Returns an enumerator that can iterate through the ApartmentList.
		/// </summary>
		/// <returns></returns>
		public IApartmentEnumerator GetEnumerator() {
			return new Enumerator(_data);
		}
		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
			return (System.Collections.IEnumerator)GetEnumerator();
		}

		/// <summary>
		///    Add a BApartment to the end of the ApartmentList.
		/// </summary>
		/// <seealso cref="ApartmentList.AddRange"/>
		public virtual int Add(Brivelin.CyAEC.Model.BApartment value) {
			if (_data.IsUnique) { // check if add
				CheckUnique(value);
			}
			int n = _data.Count;

			// The array grows only when it is completely full, so appends cost amortised constant
			// time because of the doubling.
			if (n == _data.Items.Length) {
				_data.CheckCapacity(n + 1);
			}
			;
			_data.Items[n] = value;
			// This returns the index of the new item, which is the count before the increment, as
			// IList.Add requires.
			return _data.Count++;
		}
		int System.Collections.IList.Add(object value) {
			return Add((Model.BApartment)value);
		}

		#endregion

		#region Internal

		private void AddRange(Model.BApartment[] array, int count) {
			if (count == 0) {
				return;
			}
			// Items are checked against what is already in the list and against each other, before
			// any of them are copied. A rejected range therefore adds nothing.
			if (_data.IsUnique) { // checking if add
				for (int i = 0; i < count; ++i) {
					CheckUnique(array[i]);
					for (int j = 0; j < i; ++j) {
						if (array[i] == array[j]) {
							throw new System.NotSupportedException("Can only add unique items to this collection");
						}
					}
				}
			}
			// Capacity is ensured once for the whole range rather than once per item.
			if (_data.Count + count > _data.Items.Length) {
				_data.CheckCapacity(_data.Count + count);
			}
			System.Array.Copy(array, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		}

		private void CheckUnique() {
			Model.BApartment[] items = _data.Items;
			// Each item is compared with the first index at which an equal reference occurs. If
			// that index is earlier than i, the item is a duplicate. Index 0 needs no check
			// because nothing comes before it.
			for (int i = _data.Count - 1; i > 0; --i) {
				if (IndexOf(items[i]) < i) {
					throw new System.InvalidOperationException("Collection can only contain unique items");
				}
			}
		}
		private void CheckUnique(Model.BApartment val) {
			if (IndexOf(val) >= 0) {
				throw new System.NotSupportedException("Can only add unique items to this collection");
			}
		}
		/// <summary>
		/// Setting an item to the value it already holds at the same index is allowed. Only a match
		/// at a different index counts as a duplicate.
		/// </summary>
		private void CheckUnique(Model.BApartment val, int index) {
			int x = IndexOf(val);
			if (x >= 0) {
				if (x != index) {
					throw new System.NotSupportedException("Can only add unique items to this collection");
				}
			}
		}
		#endregion

		#region Enumerator
		[ Serializable()]
		private sealed class Enumerator : IApartmentEnumerator, System.Collections.IEnumerator {
			#region Data Members
			private readonly Data _data;
			private int _index;
			private int _count;
			#endregion
			/// <summary>
			/// The count is captured here. MoveNext throws as soon as the list's count differs, so
			/// adding or removing items during enumeration is detected. A replacement that keeps
			/// the same count is not detected.
			/// </summary>
			internal Enumerator(Data list) {
				_data = list;
				_count = list.Count;
				_index = -1;
			}
			#region IEnumerator
			public Brivelin.CyAEC.Model.BApartment Current {
				get {
					if (_index < 0 || _index >= _data.Count) {
						throw new System.InvalidOperationException("Past the end of collection");
					}
					return _data.Items[_index];
				}
			}
			object System.Collections.IEnumerator.Current {
				get {
					return Current;
				}
			}
			public bool MoveNext() {
				if (_count != _data.Count) {
					throw new System.InvalidOperationException("Collection Changed");
				}
				// The index keeps advancing past the end, so Current throws after MoveNext has
				// returned false.
				return ++_index < _count;
			}
			/// <summary>
			/// Reset resynchronises with the current count, so an enumerator can be reused after
			/// the list has changed.
			/// </summary>
			public void Reset() {
				_count = _data.Count;
				_index = -1;
			}
			#endregion
		} // class Enumerator
		#endregion

		#region ReadOnlyList

		/// <summary>
		/// Every mutating member throws NotSupportedException. Reads go through the base class
		/// using the shared data.
		/// </summary>
		private sealed class ReadOnlyList : ApartmentList {
			#region Constructors

			public ReadOnlyList(Data list)
				: base(list) {
			}
			#endregion

			#region IList Implementation
			/// <summary>
			///    Return the collction as a read-only collection.
			/// </summary>
			public override bool IsReadOnly { get { return true; } }
			/// <summary>
			///    Indicates that the collection is a fixed length collection.
			/// </summary>
			public override bool IsFixedSize { get { return true; } }
			/// <summary>
			/// Indicates whether the collection can contain only unique values.
			/// Read-only.
			/// </summary>
			public override bool IsUnique {
				get {
					return base.IsUnique;
				}
				// Uniqueness cannot be changed through the wrapper. It still reports the setting
				// of the shared data.
				set {
					throw new System.NotSupportedException("This is a Read Only collection");
				}
			}

			/// <summary>
			///    Gets or sets the value at the specified index.
			/// </summary>
			/// <param name="index">The zero-based index of the element to get or set.</param>
			public override Model.BApartment this[int index] {
				get { return base[index]; }
				set { throw new System.NotSupportedException("This is a Read Only List"); }
			}
			public override int Capacity {
				get { return base.Capacity; }
				set { throw new System.NotSupportedException("This is a Read Only List"); }
			}

			#endregion

			#region IList Implementation
			/// <summary>
			///    Not supported.
			/// </summary>
			/// <remarks>Not supported: throws NotSupportedException.</remarks>
			/// <exception cref="NotSupportedException">Not supported.</exception>
			public override int Add(Model.BApartment value) {
				throw new System.NotSupportedException("This is a Read Only List");
			}

			/// <summary>
			///    Not supported.
			/// </summary>
			/// <remarks>Not supported: throws NotSupportedException.</remarks>
			/// <exception cref="NotSupportedException">Not supported.</exception>
			public override void AddRange(ApartmentList collection) {
				throw new System.NotSupportedException("This is a Read Only List");
			}
			/// <summary>
			///    Not supported.
			/// </summary>
			/// <remarks>Not supported: throws NotSupportedException.</remarks>
			/// <exception cref="NotSupportedException">Not supported.</exception>
			public override void AddRange(Model.BApartment[] array) {
				throw new System.NotSupportedException("This is a Read Only List");
			}

			/// <summary>
			///    Not supported.
			/// </summary>
			/// <remarks>Not supported: throws NotSupportedException.</remarks>
			/// <exception cref="NotSupportedException">Not supported.</exception>
			public override void Clear() {
				throw new System.NotSupportedException("This is a Read Only List");
			}

			/// <summary>
			///    Creates a read-only shallow copy of the list.
			/// </summary>
			public override object Clone() {
				// The clone gets its own Data, so it no longer follows the list it was cloned
				// from, and it stays read-only.
				return new ReadOnlyList(((ApartmentList)base.Clone())._data);
			}

			/// <summary>
			///    Not supported.
			/// </summary>
			/// <remarks>Not supported: throws NotSupportedException.</remarks>
			/// <exception cref="NotSupportedException">Not supported.</exception>
			public override void Insert(int index, Brivelin.CyAEC.Model.BApartment value) {
				throw new System.NotSupportedException("This is a Read Only List");
			}

			/// <summary>
			///    Not supported.
			/// </summary>
			/// <remarks>Not supported: throws NotSupportedException.</remarks>
			/// <exception cref="NotSupportedException">Not supported.</exception>
			public override void RemoveAt(int index) {
				throw new System.NotSupportedException("This is a Read Only List");
			}

			/// <summary>
			///    Not supported.
			/// </summary>
			/// <remarks>Not supported: throws NotSupportedException.</remarks>
			/// <exception cref="NotSupportedException">Not supported.</exception>
			public override void RemoveRange(int index, int count) {
				throw new System.NotSupportedException("This is a Read Only List");
			}


			/// <summary>
			///    Not supported.
			/// </summary>
			/// <remarks>Not supported: throws NotSupportedException.</remarks>
			/// <exception cref="NotSupportedException">Not supported.</exception>
			public override void Reverse() {
				throw new System.NotSupportedException("This is a Read Only List");
			}

			/// <summary>
			///    Not supported.
			/// </summary>
			/// <remarks>Not supported: throws NotSupportedException.</remarks>
			/// <exception cref="NotSupportedException">Not supported.</exception>
			public override void Reverse(int index, int count) {
				throw new System.NotSupportedException("This is a Read Only List");
			}


			/// <summary>
			///    Not supported.
			/// </summary>
			/// <remarks>Not supported: throws NotSupportedException.</remarks>
			/// <exception cref="NotSupportedException">Not supported.</exception>
			public override void Sort() {
				throw new System.NotSupportedException("This is a Read Only List");
			}

			/// <summary>
			///    Not supported.
			/// </summary>
			/// <remarks>Not supported: throws NotSupportedException.</remarks>
			/// <exception cref="NotSupportedException">Not supported.</exception>
			public override void Sort(System.Collections.IComparer comparer) {
				throw new System.NotSupportedException("This is a Read Only List");
			}

			/// <summary>
			///    Not supported.
			/// </summary>
			/// <remarks>Not supported: throws NotSupportedException.</remarks>
			/// <exception cref="NotSupportedException">Not supported.</exception>
			public override void Sort(int index, int count,
			System.Collections.IComparer comparer) {
				throw new System.NotSupportedException("This is a Read Only List");
			}

			/// <summary>
			///    Not supported.
			/// </summary>
			/// <remarks>Not supported: throws NotSupportedException.</remarks>
			/// <exception cref="NotSupportedException">Not supported.</exception>
			public override void TrimToSize() {
				throw new System.NotSupportedException("This is a Read Only List");
			}
			#endregion
		} //class ReadOnlyList
		#endregion
	} // class
} // namespace
