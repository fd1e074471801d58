#region

using System;
using System.Collections;
using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;
using NineRays.Obfuscator;

#endregion

namespace Brivelin.CyMath.Collections {
    /// <summary>
    /// <para>Implements a list of triangles, where duplicates are allowed.</para>
    /// <para>Both read and write operations are fast, because of the use of an
    /// array, which is also the reason it is not suitable for really large
    /// collections.</para>
    /// </summary>
    [Serializable,NotObfuscate]
    public class Triangle3List: ITriangle3List {
        /// <summary>
        /// Every instance, and every read-only wrapper made from it, goes through this Data object.
        /// Count, Items and IsUnique must stay consistent with one another: Items.Length is always
        /// at least Count, and slots at Count and beyond hold null.
        /// </summary>
        [NotObfuscate] private readonly Data _data;

        #region Construction

        /// <summary>
        /// Initializes a new instance of the Triangle3List class based on existing Data.
        /// This constructor is used by ReadOnly only.
        /// </summary>
        private Triangle3List(Data data) {
            _data = data;
        }

        /// <summary>
        /// Create new Triangle3List with Capacity = 16.
        /// </summary>
        public Triangle3List() {
            // Sized to DefaultCapacity so the first sixteen Add calls need no reallocation.
            _data = new Data();
            _data.Items = new Triangle3[16];
        }

        /// <summary>
        /// Create new Triangle3List with Capacity = capacity.
        /// </summary>
        /// <param name="capacity">Capacity of list.</param>
        public Triangle3List(int capacity) {
            if (capacity < 0) {
                throw new BaseArgumentOutOfRangeException("capacity", capacity, "ArgRange_NonNegative");
            }
            _data = new Data();
            // A capacity of 0 is allowed and gives an empty array. The first Add then grows it to
            // DefaultCapacity.
            _data.Items = new Triangle3[capacity];
        }

        /// <summary>
        /// Create new Triangle3List with Capacity = collection.Count.
        /// </summary>
        /// <param name="collection">Collection of initial items.</param>
        /// <exception cref="CyUtil.BaseArgumentNullException">collection is a null reference.</exception>
        public Triangle3List(Triangle3List collection) {
            if (collection == null) {
                throw new BaseArgumentNullException("collection");
            }
            _data = new Data();
            _data.Items = new Triangle3[collection.Count];
            // Only the first Count items are taken from the source array, because slots past Count
            // are spare capacity.
            AddRange(collection._data.Items, collection.Count);
        }

        /// <summary>
        /// Create new Triangle3List with Capacity = array.Length.
        /// </summary>
        /// <param name="array">Array of initial items.</param>
        /// <exception cref="CyUtil.BaseArgumentNullException">array is a null reference.</exception>
        public Triangle3List(Triangle3[] array) {
            if (array == null) {
                throw new BaseArgumentNullException("array");
            }
            _data = new Data();
            _data.Items = new Triangle3[array.Length];
            AddRange(array, array.Length);
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the number of elements that the Triangle3List can contain.
        /// </summary>
        public virtual int Capacity {
            // Capacity is the length of the backing array, not the number of elements held.
            get { return _data.Items.Length; }
            set {
                // Shrinking below Count would lose elements, so it is refused. Setting exactly
                // Count is allowed and has the same effect as TrimToSize.
                if (value < _data.Count) {
                    throw new BaseArgumentOutOfRangeException("value", value, "ArgRange_CapacityTooSmall");
                }
                _data.SetCapacity(value);
            }
        }

        /// <summary>
        /// Gets the element count of the Triangle3List. (Also called Cardinality).
        /// This is the actual number of elements in the list, and differs from the Capacity.
        /// </summary>
        public int Count {
            get { return _data.Count; }
        }

        /// <summary>
        /// Gets a value indicating whether the Triangle3List has a fixed size. (Always false).
        /// </summary>
        public virtual bool IsFixedSize {
            get { return false; }
        }

        /// <summary>
        /// Gets a value indicating whether the Triangle3List is read-only. (Always false).
        /// </summary>
        public virtual bool IsReadOnly {
            get { return false; }
        }

        /// <summary>
        /// Gets a value indicating whether access to the Triangle3List is synchronized. (Always false).
        /// </summary>
        public bool IsSynchronized {
            get { return false; }
        }

        /// <summary>
        /// Gets or sets whether set operations are performed.
        /// </summary>
        /// <exception cref="System.InvalidOperationException">If IsUnique implies that
        /// IndexOf(item) &lt; index for some index and item == this[index]
        /// </exception>
        /// <exception cref="CyUtil.BaseNotSupportedException">If IsUnique and set operations are performed that would result in a list with duplicate items.</exception>
        public virtual bool IsUnique {
            get { return _data.IsUnique; }
            set {
                // Turning IsUnique on checks the existing contents first, at a cost that grows
                // with Count squared. Turning it off, or setting the current value, does no check.
                if (value == _data.IsUnique) {
                    return;
                }
                if (value) {
                    AssertIsUnique();
                }
                _data.IsUnique = value;
            }
        }

        /// <summary>
        /// Gets or sets the Object at the specified index. This is the actual implementation
        /// of the indexer that can be overridden in derived classes.
        /// </summary>
        public virtual Triangle3 this[int index] {
            get {
                if (index < 0) {
                    throw new BaseArgumentOutOfRangeException("index", index, "ArgRange_NonNegative");
                }
                if (index >= _data.Count) {
                    throw new BaseArgumentOutOfRangeException("index", index, "ArgRange_ListCountOrGreater");
                }
                return _data.Items[index];
            }
            set {
                if (index < 0) {
                    throw new BaseArgumentOutOfRangeException("index", index, "ArgRange_NonNegative");
                }
                if (index >= _data.Count) {
                    throw new BaseArgumentOutOfRangeException("index", index, "ArgRange_ListCountOrGreater");
                }
                if (_data.IsUnique) {
                    // With IsUnique on, writing the same reference back to its own index is
                    // allowed. The write is refused only when the value already sits at a
                    // different index.
                    AssertNotContains(value, index);
                }
                _data.Items[index] = value;
            }
        }

        /// <summary>
        /// Gets or sets the Object at the specified index. (Explicit interface implementation for IList).
        /// This method calls the indexer defined above.
        /// </summary>
        object IList.this[int index] {
            get { return this[index]; }
            // A value that is not a Triangle3 throws InvalidCastException here, before any range
            // check runs.
            set { this[index] = (Triangle3)value; }
        }

        /// <summary>
        /// Gets an object that can be used to synchronize access to the Triangle3List.
        /// </summary>
        public object SyncRoot {
            // SyncRoot is the shared Data, so locking on it also covers any read-only wrapper over
            // the same storage.
            get { return _data; }
        }

        public double Area {
            get {
                var area = 0d;
                // The total is a plain double sum, summed in list order. An empty list gives 0.
                foreach (var t in this) {
                    area += t.Area;
                }
                return area;
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Adds an item to the end of the Triangle3List. The Capacity is
        /// adjusted if necessary.
        /// </summary>
        /// <param name="value">The Object to add to the Triangle3List.</param>
        /// <returns>The index at which the value has been added.</returns>
        public virtual int Add(Triangle3 value) {
            if (_data.IsUnique) {
                // The duplicate check runs before any state changes, so a rejected Add leaves the
                // list untouched. It is a linear scan, which makes Add O(n) whenever IsUnique is
                // on.
                AssertNotContains(value);
            }
            var count = _data.Count;
            // The array grows only when it is completely full, and the asked-for minimum is Count
            // + 1.
            if (count == _data.Items.Length) {
                _data.IncreaseCapacity(count + 1);
            }
            _data.Items[count] = value;
            // The old Count is returned, which is the index of the new item, and Count is then
            // incremented.
            return _data.Count++;
        }

        /// <summary>
        /// <b>Defined for explicit interface implementation of IList</b><br/>
        /// Adds an item to the Triangle3List.
        /// </summary>
        /// <param name="value">The Object to add to the Triangle3List.</param>
        /// <returns>The index at which the value has been added (which is the Count of the list - 1).</returns>
        /// <remarks>This method just forwards the call to the Add
        /// method. (Satisfying the requirements of IList.)</remarks>
        int IList.Add(object value) {
            return Add((Triangle3)value);
        }

        /// <summary>
        /// Adds the items of a collection to the Triangle3List.
        /// </summary>
        /// <param name="collection">The Triangle3List to add to the Triangle3List.</param>
        public virtual void AddRange(Triangle3List collection) {
            // check input
            if (collection == null) {
                throw new BaseArgumentNullException("collection");
            }
            AddRange(collection._data.Items, collection.Count);
        }

        /// <summary>
        /// Adds the items of an array to the Triangle3List.
        /// </summary>
        /// <param name="array">The items to add to the Triangle3List.</param>
        public virtual void AddRange(Triangle3[] array) {
            // check input
            if (array == null) {
                throw new BaseArgumentNullException("array");
            }
            AddRange(array, array.Length);
        }

        /// <summary>
        /// Searches the Triangle3List for a given element using a binary search
        /// algorithm. Elements of the Triangle3List are compared to the search
        /// value using the given IComparer interface. If comparer is null,
        /// elements of the Triangle3List are compared to the search value using
        /// the IComparable interface, which in that case must be implemented by
        /// all elements of the Triangle3List and the given search value. This method
        /// assumes that the Triangle3List is already sorted; if this is not the
        /// case, the result will be incorrect.
        /// The method returns the index of the given value in the list. If the
        /// list does not contain the given value, the method returns a negative
        /// integer. By applying the bitwise complement operation (~) to this
        /// negative integer, an index can be obtained that can be used to insert
        /// the value at the correct position in the list. This is also the index
        /// of the first element that is larger than the search value.
        /// </summary>
        /// <param name="value">The Object to search for.</param>
        /// <param name="comparer">The IComparer implementation to use when comparing
        /// elements, or a null reference to use IComparable.</param>
        /// <returns>The (zero-based) index of value in the sorted Triangle3List,
        /// if value is found; otherwise, a negative number, which is the bitwise
        /// complement of the index of the first element that is larger than
        /// value, or, if there is no larger element, the bitwise complement
        /// of Count.</returns>
        public int BinarySearch(Triangle3 value, IComparer comparer) {
            // Only the first Count slots are searched. Including the spare nulls beyond Count
            // would corrupt the ordering the search relies on.
            return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
        }

        /// <summary>
        /// Searches a section of the Triangle3List for a given element using a binary search
        /// algorithm. Elements of the Triangle3List are compared to the search
        /// value using the given IComparer interface. If comparer is null,
        /// elements of the Triangle3List are compared to the search value using
        /// the IComparable interface, which in that case must be implemented by
        /// all elements of the Triangle3List and the given search value. This method
        /// assumes that the Triangle3List is already sorted; if this is not the
        /// case, the result will be incorrect.
        /// The method returns the index of the given value in the list. If the
        /// list does not contain the given value, the method returns a negative
        /// integer. By applying the bitwise complement operation (~) to this
        /// negative integer, an index can be obtained that can be used to insert
        /// the value at the correct position in the list. This is also the index
        /// of the first element that is larger than the search value.
        /// </summary>
        /// <param name="index">The zero-based starting index of the range to search.</param>
        /// <param name="count">The length of the range to search.</param>
        /// <param name="value">The Object to search for.</param>
        /// <param name="comparer">The IComparer implementation to use when comparing
        /// elements, or a null reference to use IComparable.</param>
        /// <returns>The (zero-based) index of value in the specified range of
        /// the sorted Triangle3List, if value is found; otherwise, a negative
        /// number, which is the bitwise complement of the index of the first
        /// element that is larger than value, or, if there is no larger element,
        /// the bitwise complement of Count.</returns>
        /// <exception cref="CyUtil.BaseArgumentOutOfRangeException">index is out of range.
        /// -or- count is negative.</exception>
        /// <exception cref="CyUtil.BaseArgumentException">The specified range is invalid
        /// (index and count do not specify a valid range in the Triangle3List).</exception>
        public int BinarySearch(int index, int count, Triangle3 value, IComparer comparer) {
            if (index < 0) {
                throw new BaseArgumentOutOfRangeException("index", index, "ArgRange_NonNegative");
            }
            if (count < 0) {
                throw new BaseArgumentOutOfRangeException("count", count, "ArgRange_NonNegative");
            }
            // If index + count overflows int, it becomes negative and passes this check.
            // Array.BinarySearch then receives the negative count.
            if (index + count > _data.Count) {
                throw new BaseArgumentException("exception_ArgIndexCount");
            }
            return Array.BinarySearch(_data.Items, index, count, value, comparer);
        }

        /// <summary>
        /// Removes all elements from the Triangle3List.
        /// </summary>
        public virtual void Clear() {
            // Clear the elements so that the gc can reclaim the references.
            // Clear does not change the capacity.
            if (_data.Count > 0) {
                // Only the used slots need clearing, because slots past Count are already null.
                Array.Clear(_data.Items, 0, _data.Count);
                _data.Count = 0;
            }
        }

        /// <summary>
        /// Returns a new object with the same values and Count as this one.
        /// The new Triangle3List has a Capacity equal to the Count of this one.
        /// </summary>
        /// <returns>A new Triangle3List object that is a copy of this instance.</returns>
        /// <remarks>
        /// The copy is a shallow copy. This means that the elements themselves
        /// are not copied, but only the references to those elements, so
        /// there will be two references to the same object, as illustrated below:
        /// </remarks>
        /// <example>
        /// arrayListA = [15,20,25,30,35]<br/>
        /// arrayListB = arrayListA.Clone()<br/>
        /// (arrayListA[0] as Triangle3).Value = 5<br/>
        /// arrayListA = [5,20,25,30,35]<br/>
        /// arrayListB = [5,20,25,30,35]<br/>
        /// </example>
        public virtual object Clone() {
            // The new list is sized exactly to Count, so Capacity equals Count. Here Count of zero
            // becomes 16, because the constructor allocates exactly what it is given, and an empty
            // array is not later grown from DefaultCapacity.
            var ret = new Triangle3List(_data.Count);
            Array.Copy(_data.Items, 0, ret._data.Items, 0, _data.Count);
            ret._data.Count = _data.Count;
            // IsUnique is copied directly without checking again, because this list already
            // satisfies it.
            ret._data.IsUnique = _data.IsUnique;
            return ret;
        }

        /// <summary>
        /// Determines whether an element is in the Triangle3List.
        /// </summary>
        /// <param name="value">The Object to locate in the Triangle3List. The value
        /// can be a null reference.</param>
        /// <returns>true if value is found in the Triangle3List; otherwise, false.</returns>
        /// <remarks>This method determines equality using the method IndexOf.</remarks>
        public bool Contains(Triangle3 value) {
            return (IndexOf(value) >= 0);
        }

        /// <summary>
        /// <b>Defined for explicit interface implementation of IList</b><br/>
        /// Determines whether an element is in the Triangle3List.
        /// </summary>
        /// <param name="value">The Object to locate in the Triangle3List. The value
        /// can be a null reference.</param>
        /// <returns>true if value is found in the Triangle3List; otherwise, false.</returns>
        /// <remarks>This method calls the Contains method. (Satisfying
        /// the requirements of IList.)</remarks>
        bool IList.Contains(object value) {
            return Contains((Triangle3)value);
        }

        /// <summary>
        /// Returns a copy of the list in which every non-null element is cloned.
        /// </summary>
        /// <returns>A copy of the receiver.</returns>
        public Triangle3List Copy() {
            // Unlike Clone, Copy clones each element, and null entries stay null. IsUnique is not
            // carried over, so the copy always starts with IsUnique false.
            var count = _data.Count;
            var ret = new Triangle3List(count);
            var forig = _data.Items;
            var target = ret._data.Items;
            for (var i = 0; i < count; i++) {
                // Null entries are skipped instead of cloned, because Clone cannot be called on
                // null.
                if (forig[i] != null) {
                    target[i] = (Triangle3) forig[i].Clone();
                }
            }
            ret._data.Count = count;
            return ret;
        }

        /// <summary>
        /// Copies the entire Triangle3List to a one-dimensional array.
        /// </summary>
        /// <param name="array">The one-dimensional array that is the destination of the elements copied from the Triangle3List.</param>
        /// <exception cref="CyUtil.BaseArgumentNullException">array is a null reference.</exception>
        /// <exception cref="System.ArgumentException">The specified array is too small to hold all Triangle3List
        /// elements.</exception>
        public void CopyTo(Triangle3[] array) {
            ((ICollection) this).CopyTo(array, 0);
        }

        /// <summary>
        /// Copies the entire Triangle3List to a one-dimensional array, starting at the specified index of the target array.
        /// </summary>
        /// <param name="array">The one-dimensional array that is the destination of the elements copied from the Triangle3List.</param>
        /// <param name="arrayIndex">The zero-based index in array at which copying begins.</param>
        /// <exception cref="CyUtil.BaseArgumentNullException">array is a null reference.</exception>
        /// <exception cref="CyUtil.BaseArgumentOutOfRangeException">arrayIndex is less than zero.</exception>
        /// <exception cref="System.ArgumentException">arrayIndex is greater than or equal to the length of array.
        /// -or- The number of elements in the source Triangle3List is greater
        /// than the number of elements that the destination array can contain.</exception>
        public void CopyTo(Triangle3[] array, int arrayIndex) {
            ((ICollection) this).CopyTo(array, arrayIndex);
        }

        /// <summary>
        /// <b>Defined for explicit interface implementation of ICollection</b><br/>
        /// Copies the Triangle3List to a one-dimensional array.
        /// </summary>
        /// <param name="array">The one-dimensional array that is the destination of the elements copied from the Triangle3List.</param>
        /// <param name="arrayIndex">The zero-based index in array at which copying begins.</param>
        /// <exception cref="CyUtil.BaseArgumentNullException">array is a null reference.</exception>
        /// <exception cref="System.ArgumentException">Array is multidimensional.
        /// -or- arrayIndex is greater than or equal to the length of array.
        /// -or- The number of elements in the source Triangle3List is greater
        /// than the number of elements that the destination array can contain.</exception>
        /// <exception cref="CyUtil.BaseArgumentOutOfRangeException">arrayIndex is less than zero.</exception>
        void ICollection.CopyTo(Array array, int arrayIndex) {
            _data.CheckTargetArray(array, arrayIndex);
            // Only Count elements are copied, never the spare capacity.
            Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
        }

        /// <summary>
        /// Returns an enumerator that enumerates all the elements in the Triangle3List.
        /// </summary>
        /// <returns>An enumerator for the entire Triangle3List.</returns>
        public ITriangle3Enumerator GetEnumerator() {
            return new Enumerator(_data);
        }

        /// <summary>
        /// <b>Defined for explicit interface implementation of IEnumerable</b><br/>
        /// Returns an enumerator that enumerates all the elements in the Triangle3List.
        /// </summary>
        /// <returns>An IEnumerator for the entire Triangle3List.</returns>
        IEnumerator IEnumerable.GetEnumerator() {
            return GetEnumerator(); // forwarding call
        }

        /// <summary>
        /// Returns the zero-based index of the first occurence of a value in the
        /// Triangle3List. Elements are compared by reference.
        /// </summary>
        /// <param name="value">The Object to locate in the Triangle3List.
        /// The value can be null.</param>
        /// <returns>The zero-based index of the first occurrence of value
        /// within the Triangle3List, if found; otherwise, -1.</returns>
        public int IndexOf(Triangle3 value) {
            var count = _data.Count;
            var items = _data.Items;
            // Null is matched against null slots, and a non-null value is matched by reference
            // identity only. Any Equals override on Triangle3 is never consulted.
            if (value == null) {
                for (var i = 0; i < count; i++) {
                    if (items[i] == null) {
                        return i;
                    }
                }
                return -1;
            } else {
                for (var i = 0; i < count; i++) {
                    // The casts to object force a reference comparison even if Triangle3 overloads
                    // ==.
                    if ((object) value == (object) items[i]) {
                        return i;
                    }
                }
                return -1;
            }
        }

        /// <summary>
        /// <b>Defined for explicit interface implementation of IList</b><br/>
        /// Returns the zero-based index of the first occurence of a value in the
        /// Triangle3List.
        /// </summary>
        /// <param name="value">The Object to locate in the Triangle3List.
        /// The value can be null.</param>
        /// <returns>The zero-based index of the first occurrence of value
        /// within the Triangle3List, if found; otherwise, -1.</returns>
        /// <remarks>This method calls the IndexOf method. (Satisfying
        /// the requirements of IList.)</remarks>
        int IList.IndexOf(object value) {
            return IndexOf((Triangle3) value);
        }

        /// <summary>
        /// Inserts an element into the Triangle3List at the specified index. The
        /// Capacity is adjusted if necessary.
        /// </summary>
        /// <param name="index">The zero-based index at which value should be inserted.</param>
        /// <param name="value">The Object to insert.</param>
        /// <remarks>
        /// All elements currently at or above index are shifted to make room
        /// for the new element; if Count equals Capacity, we need
        /// to get the increased Capacity.
        /// </remarks>
        public virtual void Insert(int index, Triangle3 value) {
            var count = _data.Count;
            if (index < 0) {
                throw new BaseArgumentOutOfRangeException("index", index, "ArgRange_NonNegative");
            }
            // index == Count is allowed and appends at the end.
            if (index > count) {
                throw new BaseArgumentOutOfRangeException("index", index, "ArgRange_ListInsert");
            }
            if (_data.IsUnique) {
                // The check runs before the array grows, so a rejected insert changes nothing.
                AssertNotContains(value);
            }
            if (count == _data.Items.Length) {
                _data.IncreaseCapacity(count + 1);
            }

            if (index < count) {
                // Array.Copy handles overlapping source and destination correctly, so shifting the
                // tail up by one in place is well defined.
                Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
            }
            _data.Items[index] = value;
            _data.Count++;
        }

        /// <summary>
        /// <b>Defined for explicit interface implementation of IList</b><br/>
        /// Inserts an element into the Triangle3List at the specified index. The
        /// Capacity is adjusted if necessary.
        /// </summary>
        /// <param name="index">The zero-based index at which value should be inserted.</param>
        /// <param name="value">The Object to insert.</param>
        /// <remarks>This method just delegates to the 'real' Insert method.
        /// (Satisfying the requirements of IList.)</remarks>
        void IList.Insert(int index, object value) {
            Insert(index, (Triangle3) value);
        }

        /// <summary>
        /// Returns a read-only Triangle3List wrapper around the given Triangle3List.
        /// </summary>
        /// <param name="collection">The Triangle3List to wrap.</param>
        /// <returns>A read-only Triangle3List wrapper</returns>
        /// <exception cref="CyUtil.BaseArgumentNullException">collection is a null reference.</exception>
        public static Triangle3List ReadOnly(Triangle3List collection) {
            if (collection == null) {
                throw new BaseArgumentNullException("collection");
            }
            // The wrapper shares the same Data instance as the source list. Writes made through
            // the original list are therefore visible through the read-only view, and the two
            // share SyncRoot.
            return new ReadOnlyTriangle3List(collection._data);
        }

        /// <summary>
        /// Removes the first occurrence of a specific object from the Triangle3List.
        /// </summary>
        /// <param name="value">The Object to remove from the Triangle3List.
        /// The value can be null.</param>
        /// <remarks>Elements after the element to remove will be shifted
        /// one index lower, and Count will be decreased by one.</remarks>
        public void Remove(Triangle3 value) {
            var index = IndexOf(value);
            if (index >= 0) {
                RemoveAt(index);
            }
        }

        /// <summary>
        /// <b>Defined for explicit interface implementation of IList</b><br/>
        /// Removes the first occurrence of a specific object from the Triangle3List.
        /// </summary>
        /// <param name="value">The Object to remove from the Triangle3List.
        /// The value can be null.</param>
        /// <remarks>This methods just calls the Remove method. (Satisfying
        /// the requirements of IList.)</remarks>
        void IList.Remove(object value) {
            Remove((Triangle3) value);
        }

        /// <summary>
        /// Removes the element at the specified index. The Capacity is not changed.
        /// </summary>
        /// <param name="index">The zero-based index of the element to remove.</param>
        /// <exception cref="CyUtil.BaseArgumentOutOfRangeException">Index is
        /// not a valid index in the Triangle3List.</exception>
        /// <remarks>
        /// All elements above the given index are moved one index lower.
        /// Count decreases by one.
        /// </remarks>
        public virtual void RemoveAt(int index) {
            if (index < 0) {
                throw new BaseArgumentOutOfRangeException("index", index, "ArgRange_NonNegative");
            }
            if (index >= _data.Count) {
                throw new BaseArgumentOutOfRangeException("index", index, "ArgRange_ListCountOrGreater");
            }

            // Count drops before the shift, so count now indexes the last slot, which is the one
            // left vacant.
            var count = --_data.Count;
            var items = _data.Items;
            if (index < count) {
                Array.Copy(items, index + 1, items, index, count - index);
            }
            // The vacated last slot is nulled so the array keeps no stale reference and the slots
            // past Count stay null.
            items[count] = null;
        }

        /// <summary>
        /// Removes a range of elements from the Triangle3List.
        /// </summary>
        /// <param name="index">The zero-based starting index of the range of elements to remove.</param>
        /// <param name="count">The number of elements to remove.</param>
        /// <exception cref="CyUtil.BaseArgumentOutOfRangeException">Index is
        /// not a valid index in the Triangle3List.</exception>
        /// <exception cref="CyUtil.BaseArgumentException">index and count do
        /// not denote a valid range of elements in the Triangle3List.</exception>
        /// <remarks>Elements below index are not affected, but all other
        /// elements are shifted to fill the created hole. Also Count is
        /// decreased by count.</remarks>
        public virtual void RemoveRange(int index, int count) {
            if (index < 0) {
                throw new BaseArgumentOutOfRangeException("index", index, "ArgRange_NonNegative");
            }
            if (count < 0) {
                throw new BaseArgumentOutOfRangeException("count", count, "ArgRange_NonNegative");
            }
            if (index + count > _data.Count) {
                throw new BaseArgumentException("exception_ArgIndexCount");
            }

            if (count > 0) {
                // After Count is reduced, _data.Count - index is the number of tail elements to
                // move down. For example, Count 10 with index 2 and count 3 gives a new Count of 7
                // and moves 5 elements from 5 to 2.
                _data.Count -= count;
                if (index < _data.Count) {
                    Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
                }
                // The count slots freed at the end are nulled to keep the rule that slots past
                // Count hold null.
                Array.Clear(_data.Items, _data.Count, count);
            }
        }

        /// <summary>
        /// Reverses the order of the elements in the Triangle3List.
        /// </summary>
        /// <remarks>Reverse does not change the capacity.</remarks>
        public virtual void Reverse() {
            if (_data.Count > 1) {
                Array.Reverse(_data.Items, 0, _data.Count);
            }
        }

        /// <summary>
        /// Reverses the order of the elements in the specified range.
        /// Reverse does not change the capacity.
        /// </summary>
        /// <param name="index">The zero-based starting index of the range to reverse.</param>
        /// <param name="count">The number of elements in the range to reverse.</param>
        /// <exception cref="CyUtil.BaseArgumentOutOfRangeException">index is out of range.
        /// -or- count is negative.</exception>
        /// <exception cref="CyUtil.BaseArgumentException">index and count do not denote a valid
        /// range of elements in the Triangle3List.</exception>
        public virtual void Reverse(int index, int count) {
            if (index < 0) {
                throw new BaseArgumentOutOfRangeException("index", index, "ArgRange_NonNegative");
            }
            if (count < 0) {
                throw new BaseArgumentOutOfRangeException("count", count, "ArgRange_NonNegative");
            }
            if (index + count > _data.Count) {
                throw new BaseArgumentException("exception_ArgIndexCount");
            }
            // A range of fewer than two elements would be unchanged by reversing, so the call is
            // skipped.
            if (count > 1 && _data.Count > 1) {
                Array.Reverse(_data.Items, index, count);
            }
        }

        /// <summary>
        /// Sorts the elements in the entire Triangle3List using the IComparable
        /// interface implemented by each element of the Triangle3List.
        /// </summary>
        public virtual void Sort() {
            if (_data.Count > 1) {
                // Only the first Count slots are sorted. The spare null slots must stay at the
                // end.
                Array.Sort(_data.Items, 0, _data.Count);
            }
        }

        /// <summary>
        /// Sorts the elements in the entire Triangle3List using the given IComparer interface.
        /// </summary>
        /// <param name="comparer">The IComparer implementation to use when comparing
        /// elements, or a null reference to use the IComparable implementation of each
        /// element.</param>
        public virtual void Sort(IComparer comparer) {
            if (_data.Count > 1) {
                Array.Sort(_data.Items, 0, _data.Count, comparer);
            }
        }

        /// <summary>
        /// Sorts the elements in a range of elements in Triangle3List using the
        /// given IComparer interface. If comparer is null, the elements are
        /// sorted according to the IComparable interface implemented by each
        /// element of the Triangle3List (all elements must implement IComparable).
        /// </summary>
        /// <param name="index">The zero-based starting index of the range to sort.</param>
        /// <param name="count">The length of the range to sort.</param>
        /// <param name="comparer">The IComparer implementation to use when comparing
        /// elements, or a null reference to use IComparable on each element.</param>
        /// <exception cref="CyUtil.BaseArgumentOutOfRangeException">index is out of range.
        /// -or- count is negative.</exception>
        /// <exception cref="System.ArgumentException">index and count do not specify
        /// a valid range in the Triangle3List.
        /// -or- The implementation of comparer caused an error during the sort. For
        /// example, comparer might not return 0 when comparing an item
        /// with itself.</exception>
        public virtual void Sort(int index, int count, IComparer comparer) {
            if (index < 0) {
                throw new BaseArgumentOutOfRangeException("index", index, "ArgRange_NonNegative");
            }
            if (count < 0) {
                throw new BaseArgumentOutOfRangeException("count", count, "ArgRange_NonNegative");
            }
            if (index + count > _data.Count) {
                throw new BaseArgumentException("exception_ArgIndexCount");
            }
            if (count > 1 && _data.Count > 1) {
                Array.Sort(_data.Items, index, count, comparer);
            }
        }

        /// <summary>
        /// Copies the elements of the Triangle3List to a new array.
        /// </summary>
        /// <returns>An array containing the elements of the Triangle3List.</returns>
        /// <remarks>
        /// Although this method allocates a new array, it does not change the Capacity.
        /// </remarks>
        public Triangle3[] ToArray() {
            var array = new Triangle3[_data.Count];
            // The new array is exactly Count long, and the backing array is left unchanged.
            Array.Copy(_data.Items, array, _data.Count);
            return array;
        }

        /// <summary>
        /// Sets the capacity to the actual number of elements.
        /// </summary>
        public virtual void TrimToSize() {
            // When Count is 0, SetCapacity substitutes DefaultCapacity, so the list never trims to
            // an empty array.
            _data.SetCapacity(_data.Count);
        }

        #endregion

        #region Impl

        /// <summary>
        /// Pairs are found by scanning every other triangle j for each valid, not-yet-used triangle
        /// i, so the work grows with Count squared. Each pair whose CreateRectWith result is not null adds one
        /// rectangle to R, and both triangles are recorded in used. A triangle i already in used is
        /// skipped as the first member of a pair, but it can still be picked as j for a later i.
        /// The used triangles are removed from this list only after the scan ends, so indexes stay
        /// stable while the loops run.
        /// </summary>
        public Rect3List ExtractRectangles() {
            var R = new Rect3List();
            var used = new Triangle3List();
            int i;
            // Count is read once, so the loops cover only the triangles present on entry.
            var c = Count;
            for (i = 0; i < c; i++) {
                if (this[i].IsValid) {
                    var found = false;
                    // The used list is checked by reference, the same test IndexOf makes. Equal
                    // but distinct triangle objects are therefore treated as different triangles.
                    foreach (var u in used) {
                        if ((object) u == (object) this[i]) {
                            found = true;
                            break;
                        }
                    }

                    if (!found) {
                        for (var j = 0; j < c; j++) {
                            if (j != i) {
                                // A pair is tried only when CountSharedPoints returns exactly 2. Any other result
                                // skips the pair and never calls CreateRectWith.
                                if (this[i].CountSharedPoints(this[j]) == 2) {
                                    var rj = this[i].CreateRectWith(this[j]);
                                    // A null result from CreateRectWith adds nothing and marks neither
                                    // triangle as used.
                                    if (rj != null) {
                                        var q0 = R.Add(rj);
                                        var w0 = used.Add(this[i]);
                                        w0 = used.Add(this[j]);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // Remove takes out the first reference-equal match for each used entry. If one
            // triangle was recorded twice, the second Remove finds it already gone and does
            // nothing.
            foreach (var v in used) {
                Remove(v);
            }
            return R;
        }

        /// <summary>
        /// Adds an element range to the Triangle3List.
        /// </summary>
        /// <param name="array">The elements to add</param>
        /// <param name="range">The number of elements to add from the start of array.</param>
        /// <remarks>
        /// Adding a range is O(n + m), where n = Count and m = range.
        /// </remarks>
        private void AddRange(Triangle3[] array, int range) {
            // A range of zero returns before the duplicate check.
            if (range == 0) {
                return;
            }
            if (_data.IsUnique) {
                // With IsUnique on, the first range elements of array are checked, both against
                // the existing list and against each other. Any duplicate makes the call fail
                // before anything is copied.
                for (var i = 0; i < range; i++) {
                    AssertNotContains(array[i]);
                    for (var j = 0; j < i; j++) {
                        if ((object) array[j] == (object) array[i]) {
                            throw new BaseNotSupportedException("notsupported_add");
                        }
                    }
                }
            }
            if (_data.Count + range > _data.Items.Length) {
                // IncreaseCapacity doubles the array or grows it to Count + range, whichever is
                // larger.
                _data.IncreaseCapacity(_data.Count + range);
            }
            Array.Copy(array, 0, _data.Items, _data.Count, range);
            _data.Count += range;
        }

        /// <summary>
        /// Checks if IsUnique is satisfied by this Triangle3List.
        /// </summary>
        /// <exception cref="System.InvalidOperationException">IndexOf(items[index]) != index.</exception>
        private void AssertIsUnique() {
            var items = _data.Items;
            // Each element is checked against the ones before it by walking down from the end.
            // Index 0 needs no check, and lists of length 0 or 1 always pass.
            for (var index = _data.Count - 1; index > 0; index--) {
                if (IndexOf(items[index]) < index) {
                    throw new InvalidOperationException("exception_IndexOfNotEqualIndex");
                }
            }
        }

        /// <summary>
        /// Checks if IsUnique is satisfied after inserting value into Triangle3List.
        /// </summary>
        /// <param name="value">The value to check.</param>
        /// <exception cref="CyUtil.BaseNotSupportedException">value is already contained in this Triangle3List.</exception>
        private void AssertNotContains(Triangle3 value) {
            // This is a linear reference scan, so with IsUnique on each Add and Insert is O(n).
            if (IndexOf(value) >= 0) {
                throw new BaseNotSupportedException("notsupported_add");
            }
        }

        /// <summary>
        /// Checks if IsUnique is satisfied after setting items[index] to value.
        /// </summary>
        /// <param name="value">The value to check.</param>
        /// <param name="index">The index to set.</param>
        /// <exception cref="CyUtil.BaseNotSupportedException">value is already contained in this Triangle3List.</exception>
        private void AssertNotContains(Triangle3 value, int index) {
            var i = IndexOf(value);
            if (i >= 0) {
                // The value is a duplicate only if it sits at an index other than the one being
                // written.
                if (i != index) {
                    throw new BaseNotSupportedException("notsupported_add");
                }
            }
        }

        #endregion

        #region Data

        /// <summary>
        /// Stores data of a Triangle3List, which is shared by all read-only wrappers.
        /// </summary>
        [Serializable]
        private sealed class Data {
            [NotObfuscate] public const int DefaultCapacity = 16;

            #region Fields

            [NotObfuscate] public Triangle3[] Items;
            [NotObfuscate] public int Count;
            /// <summary>
            /// Enable/Disable Set-Operations on instance.
            /// </summary>
            [NotObfuscate] public bool IsUnique;

            #endregion

            #region Construction

            public Data() {
            }

            #endregion

            #region Copy

            public void CheckTargetArray(Array array, int arrayIndex) {
                if (array == null) {
                    throw new BaseArgumentNullException("array");
                }
                if (array.Rank > 1) {
                    throw new BaseArgumentException("Arg_RankMultiDimNotSupported", "array");
                }
                // An empty list copied to index 0 succeeds even into an empty array, which the
                // Length check below would otherwise reject.
                if (arrayIndex == 0 && Count == 0) {
                    return;
                }
                if (arrayIndex < 0) {
                    throw new BaseArgumentOutOfRangeException("arrayIndex", arrayIndex, "ArgRange_NonNegative");
                }
                if (arrayIndex >= array.Length) {
                    throw new BaseArgumentException("Argument_IndexOutOfArrayBounds", "arrayIndex");
                }
                // Written as a subtraction so Count + arrayIndex cannot overflow.
                if (Count > array.Length - arrayIndex) {
                    throw new BaseArgumentException("Argument_InsufficientArrayCapacity", "array");
                }
            }

            #endregion

            #region Capacity

            /// <summary>
            /// Increase the capacity of this Triangle3List to at least the specified count.
            /// </summary>
            /// <param name="value">The minimum capacity to ensure.</param>
            public void IncreaseCapacity(int value) {
                // The capacity doubles, or jumps to DefaultCapacity when the array is empty, and
                // it rises further to value if that is more. For example, Length 16 with value 17
                // gives 32, Length 0 with value 5 gives 16, and Length 4 with value 20 gives 20.
                // Doubling keeps repeated Add calls at amortised constant cost.
                var newCapacity = Items.Length == 0 ? DefaultCapacity : Items.Length * 2;
                if (newCapacity < value) {
                    newCapacity = value;
                }
                SetCapacity(newCapacity);
            }

            /// <summary>
            /// Changes the capacity to the specified value.
            /// </summary>
            public void SetCapacity(int value) {
                if (value == Items.Length) {
                    return;
                }
                // A request for zero capacity allocates DefaultCapacity slots instead of an empty
                // array. As a result, TrimToSize on an empty list leaves Capacity at 16, not 0.
                if (value == 0) {
                    Items = new Triangle3[DefaultCapacity];
                    return;
                }
                var newItems = new Triangle3[value];
                // Only the first Count slots are copied. Callers guarantee value >= Count: the
                // Capacity setter checks it, and IncreaseCapacity only grows the array.
                Array.Copy(Items, newItems, Count);
                Items = newItems;
            }

            #endregion
        }

        #endregion

        #region Enumerator

        /// <summary>
        /// Supports simple iteration over a Triangle3List.
        /// </summary>
        [Serializable]
        private sealed class Enumerator: ITriangle3Enumerator {
            private readonly Data _data;
            private int _count;
            private int _index;

            /// <summary>
            /// Initializes a new instance of the Enumerator class.
            /// </summary>
            /// <param name="data">The data.</param>
            internal Enumerator(Data data) {
                _data = data;
                // The starting count is saved here so MoveNext can detect a change in size.
                _count = data.Count;
                _index = -1;
            }

            /// <summary>
            /// Gets the current element in the collection.
            /// </summary>
            /// <value>See interface description for more.</value>
            public Triangle3 Current {
                get {
                    // Current checks against the live Count, so it throws both before the first
                    // MoveNext and after the last element.
                    if (_index < 0 || _index >= _data.Count) {
                        throw new InvalidOperationException("exception_EnumerationNotStarted");
                    }
                    return _data.Items[_index];
                }
            }

            /// <summary>
            /// Gets the current element in the collection.
            /// </summary>
            /// <value>See interface description for more.</value>
            object IEnumerator.Current {
                get { return Current; }
            }

            /// <summary>
            /// Advances the enumerator to the next element of the collection.
            /// </summary>
            /// <returns>See interface description for more.</returns>
            public bool MoveNext() {
                // The enumerator compares the count it saved with the current count to detect
                // changes. An Add or Remove after enumeration starts makes the next MoveNext
                // throw. A change that keeps Count the same, such as the indexer setter, Sort or
                // Reverse, is not detected.
                if (_count != _data.Count) {
                    throw new InvalidOperationException("exception_ElementsAdded");
                }
                // The bound is the saved count. That is valid because MoveNext has just checked it
                // equals the live Count.
                return (++_index < _count);
            }

            /// <summary>
            /// Sets the enumerator to its initial position, which is before the first element in the collection.
            /// </summary>
            public void Reset() {
                // Reset takes a fresh count, so an enumerator can be reused after the list has
                // changed.
                _count = _data.Count;
                _index = -1;
            }

            public void Dispose() {
            }
        }

        #endregion

        #region ReadOnlyTriangle3List

        /// <summary>
        /// Provides a read-only view of the Triangle3List.
        /// Functions, Properties and Indexer are passed through to the original Triangle3List,
        /// while all write methods are overridden to throw a NotSupportedException.
        /// </summary>
        private sealed class ReadOnlyTriangle3List: Triangle3List {
            /// <summary>
            /// Initializes a new instance of the ReadOnlyTriangle3List class based on existing data.
            /// </summary>
            /// <param name="data">The data. This can be the same instance that the read-write variant has.</param>
            public ReadOnlyTriangle3List(Data data): base(data) {
            }

            /// <summary>
            /// Gets or sets the number of items this Triangle3List can hold.
            /// </summary>
            public override int Capacity {
                get { return base.Capacity; }
                // Read access goes through to the shared data, and every write in this wrapper
                // throws instead of changing it.
                set { throw new BaseNotSupportedException("notsupported_write"); }
            }

            /// <summary>
            /// Gets a value indicating whether the Triangle3List has a fixed size. (Always true).
            /// </summary>
            public override bool IsFixedSize {
                get { return true; }
            }

            /// <summary>
            /// Gets a value indicating whether the Triangle3List is read-only. (Always true).
            /// </summary>
            public override bool IsReadOnly {
                get { return true; }
            }

            public override bool IsUnique {
                get { return base.IsUnique; }
                // Changing IsUnique is treated as a write, even though it would only change a
                // flag.
                set { throw new BaseNotSupportedException("notsupported_write"); }
            }

            /// <summary>
            /// Gets or sets the element at the given index.
            /// </summary>
            public override Triangle3 this[int index] {
                get { return base[index]; }
                // Reading passes through to the base indexer with its range checks. Only setting
                // is blocked.
                set { throw new BaseNotSupportedException("notsupported_write"); }
            }

            /// <summary>
            /// <b>Defined only for read only wrappers.</b><br/>
            /// Adds an item to the Triangle3List.
            /// </summary>
            /// <param name="value">The Object to add to the Triangle3List.</param>
            /// <returns>The index at which the value has been added.</returns>
            public override int Add(Triangle3 value) {
                throw new BaseNotSupportedException("notsupported_write");
            }

            /// <summary>
            /// <b>Defined only for read only wrappers.</b><br/>
            /// Adds an item collection the Triangle3List.
            /// </summary>
            /// <param name="collection">The Triangle3List to add to the Triangle3List.</param>
            public override void AddRange(Triangle3List collection) {
                throw new BaseNotSupportedException("notsupported_write");
            }

            /// <summary>
            /// <b>Defined only for read only wrappers.</b><br/>
            /// Adds an item array to the Triangle3List.
            /// </summary>
            /// <param name="array">The items to add to the Triangle3List.</param>
            public override void AddRange(Triangle3[] array) {
                throw new BaseNotSupportedException("notsupported_write");
            }

            /// <summary>
            /// <b>Defined only for read only wrappers.</b><br/>
            /// Removes all elements from the Triangle3List.
            /// </summary>
            public override void Clear() {
                throw new BaseNotSupportedException("notsupported_write");
            }

            /// <summary>
            /// Returns a new read-only object with the same values and Count as this one.
            /// </summary>
            /// <returns>A new read-only Triangle3List object that is a shallow copy of this instance.</returns>
            public override object Clone() {
                // base.Clone builds a separate writable list, and this wraps its Data. The
                // resulting read-only clone shares no storage with this view.
                return new ReadOnlyTriangle3List(((Triangle3List) base.Clone())._data);
            }

            public override void Insert(int index, Triangle3 value) {
                throw new BaseNotSupportedException("notsupported_write");
            }

            public override void RemoveAt(int index) {
                throw new BaseNotSupportedException("notsupported_write");
            }

            public override void RemoveRange(int index, int count) {
                throw new BaseNotSupportedException("notsupported_write");
            }

            public override void Reverse() {
                throw new BaseNotSupportedException("notsupported_write");
            }

            public override void Reverse(int index, int count) {
                throw new BaseNotSupportedException("notsupported_write");
            }

            public override void Sort() {
                throw new BaseNotSupportedException("notsupported_write");
            }

            public override void Sort(IComparer comparer) {
                throw new BaseNotSupportedException("notsupported_write");
            }

            public override void Sort(int index, int count, IComparer comparer) {
                throw new BaseNotSupportedException("notsupported_write");
            }

            public override void TrimToSize() {
                throw new BaseNotSupportedException("notsupported_write");
            }
        }

        #endregion
    }
}
