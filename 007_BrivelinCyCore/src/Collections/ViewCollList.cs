using System;
using System.Collections;

namespace Brivelin.CyCore.Collections
{
    /// <summary>
    /// Implements a strongly typed collection of <see cref="IView"/> elements that can be
    /// individually accessed by index.
    /// </summary>
    [Serializable]
    public class ViewCollList : IIViewCollList, IIViewCollection, IList, ICollection, IEnumerable, ICloneable
    {

        /// <summary>
        /// Holds the storage state separately from the list object, so a read-only wrapper and
        /// SyncRoot can share the same state. Changes made through the original list are visible
        /// through any wrapper built on this Data.
        /// </summary>
        [Serializable]
        [NineRays.Obfuscator.NotObfuscateAttribute]
        sealed private class Data
        {

            /// <summary>
            /// Default capacity for a new list, also used by EnsureCapacity and SetCapacity.
            /// </summary>
            [NineRays.Obfuscator.NotObfuscateAttribute]
            public const Int32 DefaultCapacity = 16;

            [NineRays.Obfuscator.NotObfuscateAttribute]
            public Brivelin.CyCore.IView[] Items;
            /// <summary>
            /// Number of used slots. Items[0..Count) are the elements, and the slots beyond Count
            /// are kept null so removed elements are not held alive.
            /// </summary>
            [NineRays.Obfuscator.NotObfuscateAttribute]
            public Int32 Count;
            [NineRays.Obfuscator.NotObfuscateAttribute]
            public Boolean IsUnique;

            public Data()
            {
            }
            /// <summary>
            /// Follows ICollection.CopyTo rules. An empty list copied to index 0 is accepted even
            /// into a zero-length array, which the check on index &gt;= array.Length would
            /// otherwise reject.
            /// </summary>
            public void ValidateCopyTarget(Array array, Int32 index)
            {
                if (array == null)
                {
                    throw new ArgumentNullException(A.UA.L(40765));
                }
                if (array.Rank > 1)
                {
                    throw new ArgumentException(A.UA.L(127872), A.UA.L(40765));
                }
                if (index == 0 && Count == 0)
                {
                    return;
                }
                if (index < 0)
                {
                    throw new ArgumentOutOfRangeException(A.UA.L(127945), index, A.UA.L(40641));
                }
                if (index >= array.Length)
                {
                    throw new ArgumentException(A.UA.L(127966), A.UA.L(127945));
                }
                // Written as a subtraction rather than Count + index, so a large index cannot
                // overflow the sum.
                if (Count > array.Length - index)
                {
                    throw new ArgumentException(A.UA.L(128047), A.UA.L(40765));
                }
            }
            /// <summary>
            /// Growth policy: an empty buffer becomes 16 slots, otherwise the size doubles, and it
            /// jumps straight to value when doubling is not enough. For example, a 16-slot buffer
            /// asked for 17 becomes 32; asked for 40, it becomes 40.
            /// </summary>
            public void EnsureCapacity(Int32 value)
            {
                Int32 v = Items.Length == 0 ? DefaultCapacity : Items.Length * 2;
                if (v < value)
                {
                    v = value;
                }
                SetCapacity(v);
            }
            public void SetCapacity(Int32 value)
            {
                if (value == Items.Length)
                {
                    return;
                }
                // A request for zero, as TrimToSize makes on an empty list, allocates 16 slots
                // rather than an empty array. The old array is dropped here without copying, which
                // is fine only because Count is 0 whenever the public callers reach this branch.
                if (value == 0)
                {
                    Items = new Brivelin.CyCore.IView[DefaultCapacity];
                }
                else
                {
                    var
                    tempItems = new Brivelin.CyCore.IView[value];
                    // Only the used prefix is copied. Callers must guarantee value >= Count, or
                    // the copy throws.
                    Array.Copy(Items, tempItems, Count);
                    Items = tempItems;
                }
            }
        }

        [Serializable]
        sealed private class Enumerator : IIViewEnumerator, IEnumerator
        {

            /// <summary>
            /// Reads the live Data rather than a snapshot, so the enumerator sees the list's
            /// current items.
            /// </summary>
            private readonly ViewCollList.Data _data;

            /// <summary>
            /// Count recorded at creation or Reset. Any Add or Remove that changes Count makes the
            /// next MoveNext throw. A change that keeps Count the same, such as setting an item,
            /// sorting or reversing, is not detected.
            /// </summary>
            private Int32 _count;
            private Int32 _index;
            internal Enumerator(ViewCollList.Data data)
            {
                _data = data;
                _count = data.Count;
                _index = -1;
            }
            public Brivelin.CyCore.IView Current
            {
                get
                {
                    // Before the first MoveNext, after the end is reached, or after the list has
                    // shrunk, Current throws rather than returning a stale slot.
                    if (_index < 0 || _index >= _data.Count)
                    {
                        throw new InvalidOperationException(A.UA.L(128154));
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
            public Boolean MoveNext()
            {
                if (_count != _data.Count)
                {
                    throw new InvalidOperationException(A.UA.L(128239));
                }
                // The index keeps advancing past the end on repeated calls, and Current keeps
                // throwing there.
                return ++_index < _count;
            }
            public void Reset()
            {
                _count = _data.Count;
                _index = -1;
            }
        }

        /// <summary>
        /// Read-only view that shares the wrapped list's Data, so it reflects later changes made
        /// through the original. Every mutating virtual member throws NotSupportedException. Remove
        /// still works through the non-virtual RemoveAt path only if RemoveAt is overridden, which
        /// it is, so Remove also throws once it finds a match. Any new mutating member added to the
        /// base class must also be overridden here.
        /// </summary>
        private sealed class ReadOnlyViewCollList : ViewCollList
        {

            public ReadOnlyViewCollList(Data array)
                : base(array)
            { }
            public override Int32 Capacity
            {
                get
                {
                    return base.Capacity;
                }
                set
                {
                    throw new NotSupportedException(A.UA.L(128346));
                }
            }
            public override Boolean IsFixedSize
            {
                get
                {
                    return true;
                }
            }
            public override Boolean IsReadOnly
            {
                get
                {
                    return true;
                }
            }
            public override Boolean IsUnique
            {
                get
                {
                    return base.IsUnique;
                }
                set
                {
                    throw new NotSupportedException(A.UA.L(128346));
                }
            }
            public override Brivelin.CyCore.IView this[Int32 index]
            {
                get
                {
                    return base[index];
                }
                set
                {
                    throw new NotSupportedException(A.UA.L(128346));
                }
            }
            public override Int32 Add(Brivelin.CyCore.IView value)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
            public override void AddRange(ViewCollList collection)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
            public override void AddRange(Brivelin.CyCore.IView[] array)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
            public override void Clear()
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
            /// <summary>
            /// Gives a read-only copy that is detached from the original's Data, rather than
            /// another view on shared state.
            /// </summary>
            public override Object Clone()
            {
                return new ReadOnlyViewCollList(((ViewCollList)base.Clone())._data);
            }
            public override void Insert(Int32 index, Brivelin.CyCore.IView value)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
            public override void RemoveAt(Int32 index)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
            public override void RemoveRange(Int32 index, Int32 count)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
            public override void Reverse()
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
            public override void Reverse(Int32 index, Int32 count)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
            public override void Sort()
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
            public override void Sort(IComparer comparer)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
            public override void Sort(Int32 index, Int32 count, IComparer comparer)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
            public override void TrimToSize()
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
        }

        /// <summary>
        /// Shared with any read-only wrappers and returned as SyncRoot, so locking on SyncRoot also
        /// guards the wrappers.
        /// </summary>
        [NineRays.Obfuscator.NotObfuscateAttribute]
        private readonly Data _data;
        /// <summary>
        /// Initializes a new instance using the specified <see cref="Array"/>.
        /// </summary>
        /// <param name="array">The reference <see cref="Array"/>.</param>
        private ViewCollList(Data array)
        {
            _data = array;
        }

        /// <summary>
        /// Initializes a new instance that is empty and the default initial capacity.
        /// </summary>
        public ViewCollList()
            : this(new Data())
        {
            _data.Items = new Brivelin.CyCore.IView[Data.DefaultCapacity];
        }
        /// <summary>
        /// Initializes a new instance that is empty and has the specified initial capacity.
        /// </summary>
        /// <param name="capacity">The number of elements that the <see cref="Array"/> object can initially store. </param>
        /// <exception cref="System.ArgumentOutOfRangeException">parameter <i>capacity</i> is less than zero.</exception>
        public ViewCollList(Int32 capacity) : this(new Data())
        {
            if (capacity < 0)
            {
                throw new ArgumentOutOfRangeException(A.UA.L(41131), capacity, A.UA.L(40641));
            }
            // A capacity of 0 is allowed and gives an empty array. The first Add then grows it to
            // 16.
            _data.Items = new Brivelin.CyCore.IView[capacity];
        }
        /// <summary>
        /// Initializes a new instance that contains the elements of the specified collection.
        /// </summary>
        /// <param name="collection">A <see cref="ViewCollList"/> whose elements are copied to the new list.</param>
        /// <exception cref="System.ArgumentNullException">parameter <i>collection</i> is <b>null</b>.</exception>
        public ViewCollList(ViewCollList collection) : this(new Data())
        {
            if (collection == null)
            {
                throw new ArgumentNullException(A.UA.L(35415));
            }
            // Sizes the buffer exactly, so copying a list of 0 elements leaves a zero-length
            // buffer.
            _data.Items = new Brivelin.CyCore.IView[collection.Count];
            // Reads the source's raw Items together with its Count, so only its live elements are
            // copied. The source's IsUnique setting is not carried over.
            AddRange(collection._data.Items, collection.Count);
        }
        /// <summary>
        /// Initializes a new instance that contains wrap the specified <see cref="IView"/> array.
        /// </summary>
        /// <param name="array">A <see cref="IView"/> instance to wrap.</param>
        /// <exception cref="System.ArgumentNullException">parameter <i>array</i> is <b>null</b>.</exception>
        public ViewCollList(Brivelin.CyCore.IView[] array) : this(new Data())
        {
            if (array == null)
            {
                throw new ArgumentNullException(A.UA.L(40765));
            }
            // The array's elements are copied, not wrapped, so later changes to the caller's array
            // do not affect this list.
            _data.Items = new Brivelin.CyCore.IView[array.Length];
            AddRange(array, array.Length);
        }

        #region Public Instance Properties

        /// <summary>
        /// Gets or sets the number of elements that the <see cref="Array"/> can contain.
        /// </summary>
        /// <value>
        /// The number of elements that the <see cref="Array"/> can contain.
        /// </value>
        /// <exception cref="System.ArgumentOutOfRangeException">
        /// The value is set to a value that is less than <see cref="Count"/>.
        /// </exception>
        /// <exception cref="System.OutOfMemoryException">
        /// There is not enough memory available on the system.
        /// </exception>
        /// <remarks>
        /// Retrieving the value of this property is an O(1) operation; setting the property is an O(n) operation.
        /// </remarks>
        public virtual Int32 Capacity
        {
            get
            {
                return _data.Items.Length;
            }
            set
            {
                // Capacity cannot be set below Count, so SetCapacity never truncates elements.
                if (value < _data.Count)
                {
                    throw new ArgumentOutOfRangeException(A.UA.L(40559), value, A.UA.L(40576));
                }
                _data.SetCapacity(value);
            }
        }
        /// <summary>
        /// Gets the number of elements actually contained in the <see cref="Array"/>.
        /// </summary>
        /// <value>
        /// The number of elements actually contained in the <see cref="Array"/>.
        /// </value>
        /// <remarks>
        /// Retrieving the value of this property is an O(1) operation.
        /// </remarks>
        public Int32 Count
        {
            get
            {
                return _data.Count;
            }
        }
        /// <summary>
        /// Gets a value indicating whether the <see cref="Array"/> has a fixed size.
        /// </summary>
        /// <remarks>
        /// Retrieving the value of this property is an O(1) operation.
        /// </remarks>
        public virtual Boolean IsFixedSize
        {
            get
            {
                return false;
            }
        }
        /// <summary>
        /// Gets a value indicating whether the <see cref="Array"/> is read-only.
        /// </summary>
        /// <remarks>
        /// Retrieving the value of this property is an O(1) operation.
        /// </remarks>
        public virtual Boolean IsReadOnly
        {
            get
            {
                return false;
            }
        }
        /// <summary>
        /// Gets a value indicating whether access to the <see cref="Array"/> is synchronized (thread safe).
        /// </summary>
        /// <remarks>
        /// Retrieving the value of this property is an O(1) operation.
        /// </remarks>
        public Boolean IsSynchronized
        {
            get
            {
                return false;
            }
        }
        /// <summary>
        /// Gets or sets whether elements in the <see cref="Array"/> are unique.
        /// </summary>
        public virtual Boolean IsUnique
        {
            get
            {
                return _data.IsUnique;
            }
            set
            {
                // Turning uniqueness on checks the existing items first and leaves the flag
                // unchanged if duplicates are found. Turning it off needs no check.
                if (value == _data.IsUnique)
                {
                    return;
                }
                if (value)
                {
                    CheckUnique();
                }
                _data.IsUnique = value;
            }
        }
        /// <summary>
        /// Gets the element by key.
        /// </summary>
        /// <param name="key">The key.</param>
        /// <returns>the element</returns>
        public IView this[Guid key]
        {
            // Returns null when no element has the key, unlike the integer indexer, which throws.
            get
            {
                return GetByKey(key);
            }
        }
        /// <summary>
        /// Gets the element at a specific index.
        /// </summary>
        /// <value>
        /// The element at a specified index.
        /// </value>
        /// <param name="index">A zero-based index of the element to get or set.</param>
        /// <exception cref="System.ArgumentOutOfRangeException">
        ///  parameter <i>index</i> is less than zero or not less than <see cref="Count"/>.
        /// </exception>
        public virtual Brivelin.CyCore.IView this[Int32 index]
        {
            get
            {
                if (index < 0)
                {
                    throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
                }
                if (index >= _data.Count)
                {
                    throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
                }
                return _data.Items[index];
            }
            set
            {
                if (index < 0)
                {
                    throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
                }
                if (index >= _data.Count)
                {
                    throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
                }
                // Uniqueness check that ignores the slot being replaced. See CheckUnique(value,
                // index).
                if (_data.IsUnique)
                {
                    CheckUnique(value, index);
                }
                _data.Items[index] = value;
            }
        }
        object IList.this[Int32 index]
        {
            get
            {
                return this[index];
            }
            set
            {
                // The cast throws InvalidCastException for a non-IView value. Null passes the
                // cast.
                this[index] = (Brivelin.CyCore.IView)value;
            }
        }
        /// <summary>
        /// Gets an object that can be used to synchronize access to the <see cref="Array"/>.
        /// </summary>
        /// <value>An object that can be used to synchronize access to the <see cref="Array"/>.</value>
        /// <remarks>
        /// Retrieving the value of this property is an O(1) operation.
        /// </remarks>
        public Object SyncRoot
        {
            get
            {
                // Returns the shared Data, so the original list and its read-only wrappers lock on
                // the same object.
                return _data;
            }
        }

        #endregion

        #region Public Instance Methods

        /// <summary>
        /// Adds an element to the end of the <see cref="Array"/>.
        /// </summary>
        /// <param name="value">The <see cref="IView"/> to be added to the end of the <see cref="Array"/>.</param>
        /// <returns>The <see cref="Array"/> index at which the <paramref name="value"/> has been added.</returns>
        /// <seealso cref="System.Collections.IList.Add(object)"/>
        public virtual Int32 Add(Brivelin.CyCore.IView value)
        {
            if (_data.IsUnique)
            {
                CheckUnique(value);
            }
            Int32 index = _data.Count;
            // Grows only when the buffer is exactly full. EnsureCapacity also handles the
            // zero-length buffer from the capacity 0 constructor, where doubling would otherwise
            // stay at 0.
            if (index == _data.Items.Length)
            {
                _data.EnsureCapacity(index + 1);
            }
            _data.Items[index] = value;
            // Returns the index of the new element: the post-increment yields the old Count.
            return _data.Count++;
        }
        Int32 IList.Add(Object value)
        {
            return Add((Brivelin.CyCore.IView)value);
        }
        /// <summary>
        /// Adds the specified collection to the end of the <see cref="Array"/>.
        /// </summary>
        /// <param name="collection">The <see cref="ViewCollList"/> whose elements are to be added to the end of the <see cref="Array"/>.</param>
        public virtual void AddRange(ViewCollList collection)
        {
            if (collection == null)
            {
                throw new ArgumentNullException(A.UA.L(35415));
            }
            AddRange(collection._data.Items, collection.Count);
        }
        /// <summary>
        /// Adds the specified items to the end of the <see cref="Array"/>.
        /// </summary>
        /// <param name="array">
        /// An <see cref="IView"/> whose elements are to be added to the end of the <see cref="Array"/>.
        /// </param>
        public virtual void AddRange(Brivelin.CyCore.IView[] array)
        {
            if (array == null)
            {
                throw new ArgumentNullException(A.UA.L(40765));
            }
            AddRange(array, array.Length);
        }
        /// <summary>
        /// Searches the entire sorted <see cref="Array"/> for an element using the specified comparer and returns the zero-based index of the element.
        /// </summary>
        /// <param name="value">The object to locate.</param>
        /// <param name="comparer">The <see cref="System.Collections.IComparer"/> to use when comparing elements.  -or- a <b>null</b> reference (Nothing in Visual Basic) to use the <see cref="IComparable"/> implementation of each element.</param>
        /// <returns>
        /// The zero-based index of <paramref name="value"/> in the sorted <see cref="Array"/>, if <paramref name="value"/> is found;
        /// otherwise, a negative number that is the bitwise complement of the index of the next element that is larger than or equal to <paramref name="value"/>,
        /// or the bitwise complement of <see cref="Count"/>, if there is no larger element.
        /// </returns>
        public Int32 BinarySearch(Brivelin.CyCore.IView value, IComparer comparer)
        {
            // The whole-list overload checks no range itself. The caller must have sorted the list
            // with a compatible comparer, or the result is undefined.
            return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
        }
        /// <summary>
        /// Searches a range of elements in the sorted <see cref="Array"/> for an element using the specified comparer and returns the zero-based index of the element.
        /// </summary>
        /// <param name="index">The zero-based starting index of the range to search.</param>
        /// <param name="count">The length of the range to search.</param>
        /// <param name="value">The object to locate.</param>
        /// <param name="comparer">The <see cref="System.Collections.IComparer"/> to use when comparing elements.  -or- a <b>null</b> (Nothing in Visual Basic) to use the <see cref="IComparable"/> implementation of each element.</param>
        /// <returns>
        /// The zero-based index of <paramref name="value"/> in the sorted <see cref="Array"/>, if <paramref name="value"/> is found;
        /// otherwise, a negative number that is the bitwise complement of the index of the next element that is larger than or equal to <paramref name="value"/>,
        /// or the bitwise complement of <see cref="Count"/>, if there is no larger element.
        /// </returns>
        /// <exception cref="System.ArgumentOutOfRangeException">
        /// parameter <i>index</i> or <i>count</i> is less than zero.
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// parameter <i>index</i> and <i>count</i> do not denote a valid range <paramref name="value"/> in the <see cref="Array"/>.
        /// </exception>
        public Int32 BinarySearch(Int32 index, Int32 count, Brivelin.CyCore.IView value, IComparer comparer)
        {
            if (index < 0)
            {
                throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
            }
            if (count < 0)
            {
                throw new ArgumentOutOfRangeException(A.UA.L(40835), count, A.UA.L(40641));
            }
            // Together with the non-negative checks, this keeps the range inside the live
            // elements. Spare capacity is never searched, sorted or reversed.
            if (index + count > _data.Count)
            {
                throw new ArgumentException(A.UA.L(40846));
            }
            return Array.BinarySearch(_data.Items, index, count, value, comparer);
        }
        /// <summary>
        /// Removes all elements from the <see cref="Array"/>.
        /// </summary>
        /// <remarks>
        /// <b>Clear</b> sets Count to zero, and releases all references to the objects in <see cref="Array"/>.
        /// This method does not set Capacity to zero.
        /// If Count is already zero, the method does nothing.
        /// </remarks>
        public virtual void Clear()
        {
            if (_data.Count == 0)
            {
                return;
            }
            // Clears only the used slots. Capacity stays the same, and the rest of the buffer is
            // already null.
            Array.Clear(_data.Items, 0, _data.Count);
            _data.Count = 0;
        }
        /// <summary>
        /// Creates a shallow copy of the <see cref="Array"/>.
        /// </summary>
        /// <returns>
        /// A shallow copy of the <see cref="Array"/>.
        /// </returns>
        public virtual Object Clone()
        {
            // The new buffer is sized to Count, so a clone of an empty list has zero capacity. The
            // copy is shallow: the same IView references are shared.
            var temp = new ViewCollList(_data.Count);
            Array.Copy(_data.Items, 0, temp._data.Items, 0, _data.Count);
            temp._data.Count = _data.Count;
            temp._data.IsUnique = _data.IsUnique;
            return temp;
        }
        /// <summary>
        /// Determines whether an element is in the <see cref="Array"/>.
        /// </summary>
        /// <param name="value">The <see cref="IView"/> object to locate in the <see cref="Array"/>.</param>
        /// <returns>
        /// <b>true</b> if <paramref name="value"/> is found in the <see cref="Array"/>;
        /// false otherwise.
        /// </returns>
        public Boolean Contains(Brivelin.CyCore.IView value)
        {
            return IndexOf(value) >= 0;
        }
        Boolean IList.Contains(Object value)
        {
            return Contains((Brivelin.CyCore.IView)value);
        }
        /// <summary>
        /// Determines whether an element with the specified <see cref="Guid"/> is in the <see cref="Array"/>.
        /// </summary>
        /// <param name="key">The <see cref="Guid"/> object to locate in the <see cref="Array"/>.</param>
        /// <returns>
        /// <b>true</b> if <paramref name="key"/> is found in the <see cref="Array"/>;
        /// false otherwise.
        /// </returns>
        public Boolean ContainsKey(Guid key)
        {
            return IndexOfKey(key) >= 0;
        }
        /// <summary>
        /// Copies the entire <see cref="Array"/> to a compatible one-dimensional <see cref="System.Array"/>, starting at the beginning of the target array.
        /// </summary>
        /// <param name="array">
        /// The one-dimensional <see cref="System.Array"/> that is the destination of the elements copied from <see cref="Array"/>.
        /// </param>
        /// <seealso cref="System.Collections.ICollection.CopyTo(Array, Int32)"/>
        public void CopyTo(Brivelin.CyCore.IView[] array)
        {
            CopyTo(array, 0);
        }
        /// <summary>
        /// Copies the entire <see cref="Array"/> to a compatible one-dimensional
        /// array, starting at the specified index of the target array.
        /// </summary>
        /// <param name="array">
        /// The one-dimensional <see cref="System.Array"/> that is the destination of the elements copied from <see cref="Array"/>.
        /// </param>
        /// <param name="arrayIndex">The zero-based index in <paramref name="array"/> at which copying begins.</param>
        public void CopyTo(Brivelin.CyCore.IView[] array, Int32 arrayIndex)
        {
            ((ICollection)this).CopyTo(array, arrayIndex);
        }
        void ICollection.CopyTo(Array array, Int32 arrayIndex)
        {
            // Validation comes before Array.Copy so errors use this class's messages. Array.Copy
            // still throws for a target whose element type cannot hold IView.
            _data.ValidateCopyTarget(array, arrayIndex);
            Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
        }
        /// <summary>
        /// Gets the <see cref="IView"/> with the specified key.
        /// </summary>
        /// <param name="key">The key.</param>
        /// <returns>the value</returns>
        public IView GetByKey(Guid key)
        {
            Int32 index = IndexOfKey(key);
            if (index >= 0)
            {
                return _data.Items[index];
            }
            return null;
        }
        /// <summary>
        /// Returns an enumerator to enumerate all the elements of the collection.
        /// </summary>
        public IIViewEnumerator GetEnumerator()
        {
            return new Enumerator(_data);
        }
        IEnumerator IEnumerable.GetEnumerator()
        {
            return (IEnumerator)GetEnumerator();
        }
        /// <summary>
        /// Searches for the specified <see cref="IView"/> and returns the zero-based index of the first occurrence within the entire <see cref="Array"/>.
        /// </summary>
        /// <param name="value">The <see cref="IView"/> to locate in the <see cref="Array"/>. The value can be <b>null</b>.</param>
        /// <returns>
        /// The zero-based index of the first occurrence of <paramref name="value"/> within the entire <see cref="Array"/>,
        /// if found; otherwise, –1.
        /// </returns>
        public Int32 IndexOf(Brivelin.CyCore.IView value)
        {
            Int32 count = _data.Count;
            var items = _data.Items;
            // Nulls are matched by reference, because calling Equals on a null value is not
            // possible.
            if (value == null)
            {
                for (var i = 0; i < count; i++)
                {
                    if (items[i] == null)
                    {
                        return i;
                    }
                }
                return -1;
            }
            for (var i = 0; i < count; i++)
            {
                // Equality follows the argument's Equals override, not reference identity.
                if (value.Equals(items[i]))
                {
                    return i;
                }
            }
            return -1;
        }
        Int32 IList.IndexOf(Object value)
        {
            return IndexOf((Brivelin.CyCore.IView)value);
        }
        /// <summary>
        /// Searches for the specified <see cref="Guid"/> and returns the zero-based index of the first occurrence within the entire <see cref="Array"/>.
        /// </summary>
        /// <param name="key">The <see cref="Guid"/> to locate in the <see cref="Array"/>.</param>
        /// <returns>
        /// The zero-based index of the first occurrence of <paramref name="key"/> within the entire <see cref="Array"/>,
        /// if found; otherwise, –1.
        /// </returns>
        public Int32 IndexOfKey(Guid key)
        {
            Int32 count = _data.Count;
            var items = _data.Items;
            for (var i = 0; i < count; i++)
            {
                var item = items[i];
                // Null entries are skipped, so a list holding nulls can still be searched by key.
                // If several elements share a ViewGuid, the first one wins. IsUnique compares with
                // Equals, not by key, so it does not rule that out.
                if (item != null)
                {
                    if (key.Equals(item.ViewGuid))
                    {
                        return i;
                    }
                }
            }
            return -1;
        }
        /// <summary>
        /// Inserts an element into the <see cref="Array"/> at the specified index.
        /// </summary>
        /// <param name="index">The zero-based index at which <paramref name="value"/> should be inserted.</param>
        /// <param name="value">The <see cref="IView"/> to insert. The value can be <b>null</b>.</param>
        public virtual void Insert(Int32 index, Brivelin.CyCore.IView value)
        {
            Int32 count = _data.Count;
            if (index < 0)
            {
                throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
            }
            // Index equal to Count is allowed and appends at the end.
            if (index > count)
            {
                throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40776));
            }
            // The uniqueness check runs before growth or shifting, so a rejected insert leaves the
            // list unchanged.
            if (_data.IsUnique)
            {
                CheckUnique(value);
            }
            if (count == _data.Items.Length)
            {
                _data.EnsureCapacity(count + 1);
            }
            // Shifts the tail right by one, using the spare slot guaranteed by the growth step
            // above. Array.Copy handles the overlapping source and target.
            if (index < count)
            {
                Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
            }
            _data.Items[index] = value;
            _data.Count++;
        }
        void IList.Insert(Int32 index, Object value)
        {
            Insert(index, (Brivelin.CyCore.IView)value);
        }
        /// <summary>
        /// Returns a read-only <see cref="ViewCollList"/> wrapper for the specified <see cref="Array"/>.
        /// </summary>
        /// <param name="collection">The <see cref="Array"/> to wrap.</param>
        /// <returns>A read-only <see cref="ViewCollList"/> wrapper around <paramref name="collection"/>.</returns>
        /// <remarks>
        /// An instance of the <see cref="ViewCollList"/> class is always read/write.
        /// Passing read-only instance to methods resulting in a read-only method signature,
        /// allows you to prevent accidential changes to the shape of the instance, such as
        /// removing, inserting elements, or changing elements by reference.
        /// </remarks>
        public static ViewCollList ReadOnly(ViewCollList collection)
        {
            if (collection == null)
            {
                throw new ArgumentNullException(A.UA.L(35415));
            }
            // Wraps the same Data instead of copying it, so the wrapper costs O(1) and stays in
            // step with the original.
            return new ReadOnlyViewCollList(collection._data);
        }
        /// <summary>
        /// Removes the first occurrence of a specific <see cref="IView"/> from the <see cref="Array"/>.
        /// </summary>
        /// <param name="value">The <see cref="IView"/> to remove from the <see cref="Array"/>.</param>
        public void Remove(Brivelin.CyCore.IView value)
        {
            // Goes through the virtual RemoveAt, so on a read-only wrapper this throws when a
            // match exists and does nothing when none does.
            Int32 index = IndexOf(value);
            if (index >= 0)
            {
                RemoveAt(index);
            }
        }
        void IList.Remove(Object value)
        {
            Remove((Brivelin.CyCore.IView)value);
        }
        /// <summary>
        /// Removes the element at the specified index.
        /// </summary>
        /// <param name="index">The index of the element to remove.</param>
        public virtual void RemoveAt(Int32 index)
        {
            Int32 count = _data.Count;
            if (index < 0)
            {
                throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
            }
            if (index >= count)
            {
                throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
            }
            // Count is reduced before the shift, so newCount is the index of the last element
            // before removal.
            var newCount = --_data.Count;
            var items = _data.Items;
            if (index < newCount)
            {
                Array.Copy(items, index + 1, items, index, newCount - index);
            }
            // The vacated last slot is set to null so the removed reference is not kept alive.
            items[newCount] = null;
        }
        /// <summary>
        /// Removes a range of elements from the <see cref="Array"/>.
        /// </summary>
        /// <param name="index">The zero-based starting index of the range of elements to remove.</param>
        /// <param name="count">The number of elements to remove.</param>
        public virtual void RemoveRange(Int32 index, Int32 count)
        {
            if (index < 0)
            {
                throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
            }
            if (count < 0)
            {
                throw new ArgumentOutOfRangeException(A.UA.L(40835), count, A.UA.L(40641));
            }
            if (index + count > _data.Count)
            {
                throw new ArgumentException(A.UA.L(40846));
            }
            // A zero-length range at index Count is valid and does nothing.
            if (count == 0)
            {
                return;
            }
            // After this, _data.Count is the new length. The tail beginning at index + count moves
            // down to fill the gap.
            _data.Count -= count;
            if (index < _data.Count)
            {
                Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
            }
            // Nulls the count slots left free at the end after the shift.
            Array.Clear(_data.Items, _data.Count, count);
        }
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
        /// <exception cref="System.ArgumentOutOfRangeException">
        /// parameter <i>index</i> or <i>count</i> is less than zero.
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// parameter <i>index</i> and <i>count</i> do not denote a valid range of elements in the <see cref="Array"/>.
        /// </exception>
        public virtual void Reverse(Int32 index, Int32 count)
        {
            if (index < 0)
            {
                throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
            }
            if (count < 0)
            {
                throw new ArgumentOutOfRangeException(A.UA.L(40835), count, A.UA.L(40641));
            }
            if (index + count > _data.Count)
            {
                throw new ArgumentException(A.UA.L(40846));
            }
            // Reversing or sorting fewer than two elements would change nothing, so the call is
            // skipped.
            if (count > 1 && _data.Count > 1)
            {
                Array.Reverse(_data.Items, index, count);
            }
        }
        /// <summary>
        /// Sorts the elements in the entire <see cref="Array"/>.
        /// </summary>
        public virtual void Sort()
        {
            if (_data.Count > 1)
            {
                // Uses each element's IComparable. It throws InvalidOperationException if any
                // element does not implement it. Array.Sort is not stable, so equal elements may
                // change order.
                Array.Sort(_data.Items, 0, _data.Count);
            }
        }
        /// <summary>
        /// Sorts the elements in the entire <see cref="Array"/> using the specified <see cref="System.Collections.IComparer"/>.
        /// </summary>
        /// <param name="comparer">
        /// The <see cref="System.Collections.IComparer"/> implementation to use when comparing elements.
        /// -or- a <b>null</b> reference (Nothing in Visual Basic) to use the <see cref="IComparable"/> implementation of each element.
        /// </param>
        public virtual void Sort(IComparer comparer)
        {
            if (_data.Count > 1)
            {
                Array.Sort(_data.Items, 0, _data.Count, comparer);
            }
        }
        /// <summary>
        /// Sorts the elements in a range of elements in the <see cref="Array"/> using the specified <see cref="System.Collections.IComparer"/>.
        /// </summary>
        /// <param name="index">The zero-based starting index of the range to sort.</param>
        /// <param name="count">The length of the range to sort.</param>
        /// <param name="comparer">
        /// The <see cref="System.Collections.IComparer"/> implementation to use when comparing elements.
        /// -or- a <b>null</b> reference (Nothing in Visual Basic) to use the <see cref="IComparable"/> implementation of each element.
        /// </param>
        /// <exception cref="System.ArgumentOutOfRangeException">
        /// parameter <i>index</i> or <i>count</i> is less than zero.
        /// </exception>
        /// <exception cref="System.ArgumentException">
        /// parameter <i>index</i> and <i>count</i> do not denote a valid range of elements in the <see cref="Array"/>.
        /// </exception>
        public virtual void Sort(Int32 index, Int32 count, IComparer comparer)
        {
            if (index < 0)
            {
                throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
            }
            if (count < 0)
            {
                throw new ArgumentOutOfRangeException(A.UA.L(40835), count, A.UA.L(40641));
            }
            if (index + count > _data.Count)
            {
                throw new ArgumentException(A.UA.L(40846));
            }
            if (count > 1 && _data.Count > 1)
            {
                Array.Sort(_data.Items, index, count, comparer);
            }
        }
        /// <summary>
        /// Copies the elements of the <see cref="Array"/> to a new <b>Array</b>.
        /// </summary>
        /// <returns>
        /// A <b>Array</b> containing copies of the elements of the <see cref="Array"/>.
        /// </returns>
        public Brivelin.CyCore.IView[] ToArray()
        {
            // The result is sized to Count, not Capacity. It is a new array, but holds the same
            // IView references.
            var destinationArray = new Brivelin.CyCore.IView[_data.Count];
            Array.Copy(_data.Items, destinationArray, _data.Count);
            return destinationArray;
        }
        /// <summary>
        /// Sets the capacity to the actual number of elements in the <see cref="Array"/>.
        /// </summary>
        /// <remarks>
        /// This method can be used to minimize the <see cref="Array"/>'s memory overhead if no new elements will be added to the Array.
        /// <para/>
        /// The cost of reallocating and copying a large <see cref="Array"/> can be considerable, however, so the TrimToSize method should be used sparingly.
        /// </remarks>
        public virtual void TrimToSize()
        {
            // On an empty list this sets capacity to 16, not 0, because SetCapacity treats zero as
            // a request for the default.
            _data.SetCapacity(_data.Count);
        }

        #endregion

        #region Private Instance Methods

        /// <summary>
        /// Shared append path for the constructors and public AddRange overloads. Only the first
        /// count slots of items are copied, so a source list's unused capacity is never appended.
        /// An empty range returns before any uniqueness check or growth.
        /// </summary>
        private void AddRange(Brivelin.CyCore.IView[] items, Int32 count)
        {
            if (count == 0)
            {
                return;
            }
            if (_data.IsUnique)
            {
                // Each item is checked against what is already stored and against the items
                // before it in the incoming range.
                for (var i = 0; i < count; i++)
                {
                    CheckUnique(items[i]);
                    for (var j = 0; j < i; j++)
                    {
                        if (items[i] == null ? items[j] == null : items[i].Equals(items[j]))
                        {
                            throw new NotSupportedException(A.UA.L(41024));
                        }
                    }
                }
            }
            // Grows once for the whole range rather than per element. EnsureCapacity either
            // doubles or jumps straight to the needed size: with 16 slots holding 10 items and 20
            // more arriving, 32 is enough; with 40 arriving, it grows to 50.
            if (_data.Count + count > _data.Items.Length)
            {
                _data.EnsureCapacity(_data.Count + count);
            }
            // Count is raised only after the copy, so a failure in the uniqueness loop or the
            // growth leaves the list unchanged.
            Array.Copy(items, 0, _data.Items, _data.Count, count);
            _data.Count += count;
        }
        /// <summary>
        /// Checks the stored items for duplicates before uniqueness is switched on. Walking from
        /// the end, an item whose first match by IndexOf lies at a lower index has an earlier twin.
        /// Index 0 is never tested because nothing can come before it. The cost is quadratic in
        /// Count.
        /// </summary>
        private void CheckUnique()
        {
            var items = _data.Items;
            for (var i = _data.Count - 1; i > 0; i--)
            {
                if (IndexOf(items[i]) < i)
                {
                    throw new InvalidOperationException(A.UA.L(40933));
                }
            }
        }
        /// <summary>
        /// Used on add and insert: any existing equal element, including a stored null when value
        /// is null, is a duplicate. Note that this throws NotSupportedException, while enabling
        /// uniqueness over existing duplicates throws InvalidOperationException.
        /// </summary>
        private void CheckUnique(Brivelin.CyCore.IView value)
        {
            if (IndexOf(value) >= 0)
            {
                throw new NotSupportedException(A.UA.L(41024));
            }
        }
        /// <summary>
        /// Used when replacing by index: a match at the slot being overwritten is allowed, so
        /// assigning an element back to its own position does not count as a duplicate.
        /// </summary>
        private void CheckUnique(Brivelin.CyCore.IView value, Int32 index)
        {
            var i = IndexOf(value);
            if (i >= 0)
            {
                if (i != index)
                {
                    throw new NotSupportedException(A.UA.L(41024));
                }
            }
        }
        #endregion
    }
}
