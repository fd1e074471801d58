using System;
using System.Text;
using System.Collections;
using Brivelin.PrilaZo.Globalization;
using Brivelin.PrilaZo.IO;
using NR = NineRays.Obfuscator.NotObfuscateAttribute;

namespace Brivelin.PrilaZo.IO
{
    /// <summary>
    /// A list of the loaders registered with the application.
    /// </summary>
    [Serializable]
    public class LoaderList : ILoaderList, ILoaderCollection, IList, ICollection, IEnumerable, ICloneable
    {
        /// <summary>Holds the storage of a list</summary>
        /// <remarks>This class and its fields are not renamed by the obfuscator.</remarks>
        [Serializable, NR]
        private sealed class Data
        {
            /// <summary>Default initial capacity (= 16)</summary>
            [NR]
            public const Int32 DefaultCapacity = 16;

            /// <summary>Items</summary>
            [NR]
            public ILoader[] Items;

            /// <summary>Count</summary>
            [NR]
            public Int32 Count;

            /// <summary>IsUnique</summary>
            [NR]
            public Boolean IsUnique;

            public Data () {}

            public void Validate(Array array, Int32 arrayIndex)
            {
                if (array == null)
                    throw new BaseArgumentNullException(A.PC.L(17164));
                if (array.Rank > 1)
                    throw new ArgumentException(A.PC.L(22077), A.PC.L(17164));
                if (arrayIndex == 0 && Count == 0)
                    return;
                if (arrayIndex < 0)
                    throw new BaseArgumentOutOfRangeException(A.PC.L(22150), arrayIndex, A.PC.L(17019));
                if (arrayIndex >= array.Length)
                    throw new ArgumentException(A.PC.L(22171), A.PC.L(22150));
                if (Count > (array.Length - arrayIndex))
                    throw new ArgumentException(A.PC.L(22252), A.PC.L(17164));
            }

            public void ValidateCapacity(Int32 minCapacity)
            {
                // Growth doubles the current length, or starts at 16 from an empty array; if that
                // is still too small the requested minimum is used. For example a full 16-slot
                // array grows to 32.
                Int32 newCapacity = Items.Length == 0 ? DefaultCapacity : Items.Length * 2;
                if (newCapacity < minCapacity)
                    newCapacity = minCapacity;
                ValidateCapacityExact(newCapacity);
            }

            public void ValidateCapacityExact (Int32 newCapacity)
            {
                if (newCapacity == Items.Length)
                    return;

                // A requested capacity of zero still allocates 16 slots, so TrimToSize on an empty
                // list leaves 16, not 0.
                if (newCapacity == 0)
                    Items = new ILoader[DefaultCapacity];
                else
                {
                    var temp = new ILoader[newCapacity];
                    // Only the first Count items are copied; callers must not ask for less than
                    // Count or items are lost.
                    Array.Copy(Items, temp, Count);
                    Items = temp;
                }
            }
        }

        /// <summary>Enumerator over the items of a <see cref="LoaderList"/></summary>
        [Serializable]
        private sealed class Enumerator : ILoaderEnumerator, IEnumerator
        {
            /// <summary>Source of data</summary>
            private readonly Data _data;

            /// <summary>Count cached at start of iteration</summary>
            private Int32 _count;

            /// <summary>Current index</summary>
            private Int32 _index;

            /// <summary>Ctor</summary>
            /// <param name="data"><see cref="Data"/></param>
            internal Enumerator(Data data)
            {
                _data = data;
                // Count is cached so MoveNext can detect an Add or Remove during iteration;
                // changes that keep the count, such as setting an item, are not detected.
                _count = data.Count;
                _index = -1;
            }

            #region IEnumerator Members

            /// <summary>Returns current item</summary>
            public ILoader Current
            {
                get
                {
                    // Current checks against the live count rather than the cached one, so it
                    // throws before the first MoveNext and after the end.
                    if (_index < 0 || _index >= _data.Count)
                        throw new InvalidOperationException(A.PC.L(22359));
                    return _data.Items[_index];
                }
            }

            /// <summary>Returns current item</summary>
            Object IEnumerator.Current { get { return Current; } }

            /// <summary>Moves to next item</summary>
            public Boolean MoveNext()
            {
                if (_count != _data.Count)
                    throw new InvalidOperationException(A.PC.L(22444));
                return (++_index < _count);
            }

            /// <summary>Resets the search from the beginning</summary>
            public void Reset()
            {
                _count = _data.Count;
                _index = -1;
            }

            #endregion
        }

        /// <summary>
        /// Shares the given Data rather than copying it, so the read-only view still shows later
        /// changes made through the original list.
        /// </summary>
        private sealed class ReadOnlyList : LoaderList
        {
            /// <summary>Ctor</summary>
            /// <param name="data"><see cref="LoaderList.Data"/></param>
            public ReadOnlyList(Data data) : base(data) { }

            public override Int32 Capacity
            {
                get { return base.Capacity; }
                set { throw new NotSupportedException(A.PC.L(22551)); }
            }

            public override Boolean IsFixedSize { get { return true; } }

            public override Boolean IsReadOnly { get { return true; } }

            public override Boolean IsUnique
            {
                get { return base.IsUnique; }
                set { throw new NotSupportedException(A.PC.L(22551)); }
            }

            public override ILoader this[Int32 index]
            {
                get { return base[index]; }
                set { throw new NotSupportedException(A.PC.L(22551)); }
            }

            public override Int32 Add(ILoader value) { throw new NotSupportedException(A.PC.L(22551)); }
            public override void AddRange(LoaderList collection) { throw new NotSupportedException(A.PC.L(22551)); }
            public override void AddRange(ILoader[] array) { throw new NotSupportedException(A.PC.L(22551)); }
            public override void Clear() { throw new NotSupportedException(A.PC.L(22551)); }

            public override Object Clone()
            {
                LoaderList temp = (LoaderList) base.Clone();
                // The clone of a read-only list is itself read-only, around a fresh copy of the
                // data.
                return new ReadOnlyList(temp._data);
            }
            public override void Insert(Int32 index, ILoader value) { throw new NotSupportedException(A.PC.L(22551)); }
            public override void RemoveAt(Int32 index) { throw new NotSupportedException(A.PC.L(22551)); }
            public override void RemoveRange(Int32 index, Int32 count) { throw new NotSupportedException(A.PC.L(22551)); }
            public override void Reverse() { throw new NotSupportedException(A.PC.L(22551)); }
            public override void Reverse(Int32 index, Int32 count) { throw new NotSupportedException(A.PC.L(22551)); }
            public override void Sort() { throw new NotSupportedException(A.PC.L(22551)); }
            public override void Sort(IComparer comparer) { throw new NotSupportedException(A.PC.L(22551)); }
            public override void Sort(Int32 index, Int32 count, IComparer comparer) { throw new NotSupportedException(A.PC.L(22551)); }
            public override void TrimToSize() { throw new NotSupportedException(A.PC.L(22551)); }
        }//class

        /// <summary>
        /// holds the local data for the current instance of LoaderList
        /// </summary>
        [NR] private readonly Data _data;

        /// <summary>Ctor</summary>
        /// <param name="data"><see cref="Data"/></param>
        private LoaderList(Data data)
        {
            _data = data;
        }

        /// <summary>Default constructor</summary>
        public LoaderList()
        {
			this._data = new Data();
			// The default constructor allocates 16 slots at once rather than an empty array.
			this._data.Items = new ILoader[Data.DefaultCapacity];
        }

        /// <summary>Ctor</summary>
        /// <param name="capacity">Initial capacity</param>
        /// <exception cref="BaseArgumentOutOfRangeException"> 
        /// Capacity is negative</exception>
        public LoaderList(Int32 capacity)
        {
            if (capacity < 0)
                throw new BaseArgumentOutOfRangeException(A.PC.L(17530), capacity, A.PC.L(17019));
			this._data = new Data();
			this._data.Items = new ILoader[capacity];
        }

        /// <summary>Copy constructor</summary>
        /// <param name="collection">Collection to copy from</param>
        /// <exception cref="BaseArgumentNullException"> 
        /// Collection is null</exception>
        public LoaderList(LoaderList collection)
        {
            if (collection == null)
                throw new BaseArgumentNullException(A.PC.L(17143));
			this._data = new Data();
			this._data.Items = new ILoader[collection.Count];
            // Goes through the private AddRange with the source's Count, since the source array
            // may be longer than the items it holds.
            AddRange(collection._data.Items, collection.Count);
        }

        /// <summary>Ctor</summary>
        /// <param name="array">Array to copy from</param>
        /// <exception cref="BaseArgumentNullException"> 
        /// Array is null</exception>
        public LoaderList(ILoader[] array)
        {
            if (array == null)
                throw new BaseArgumentNullException(A.PC.L(17164));
			this._data = new Data();
			this._data.Items = new ILoader[array.Length];
            AddRange(array, array.Length);
        }

        #region IList Members

        /// <summary>Capacity</summary>
        /// <exception cref="BaseArgumentOutOfRangeException"> 
        /// Value is less than Count</exception>
        public virtual Int32 Capacity
        {
            get { return _data.Items.Length; }
            set
            {
                // Capacity may not drop below Count; a value of zero on an empty list still ends
                // up as 16 slots.
                if (value < _data.Count)
                    throw new BaseArgumentOutOfRangeException(A.PC.L(16926), value, A.PC.L(16943));
                _data.ValidateCapacityExact(value);
            }
        }

        /// <summary>Count</summary>
        public Int32 Count
        {
            get { return _data.Count; }
        }

        /// <summary>IsFixedSize</summary>
        public virtual Boolean IsFixedSize { get { return false; } }

        /// <summary>IsReadOnly</summary>
        public virtual Boolean IsReadOnly { get { return false; } }

        /// <summary>IsSynchronized</summary>
        public Boolean IsSynchronized { get { return false; } }

        /// <summary>IsUnique</summary>
        public virtual Boolean IsUnique
        {
            get { return _data.IsUnique; }
            set
            {
                if (value == _data.IsUnique)
                    return;
                // Switching uniqueness on first checks existing items and throws if any item
                // appears twice, leaving the flag unchanged.
                if (value)
                    EnsureUnique();
                _data.IsUnique = value;
            }
        }

        /// <summary>Indexer</summary>
        /// <param name="index">Index</param>
        /// <exception cref="BaseArgumentOutOfRangeException"> 
        /// Index &lt; 0 || Index &gt;= Count</exception>
        /// <exception cref="InvalidOperationException">
        /// <see cref="IsUnique"/> is true and non-unique element was detected</exception>
        public virtual ILoader this[Int32 index]
        {
            get
            {
                if (index < 0)
                    throw new BaseArgumentOutOfRangeException(A.PC.L(17008), index, A.PC.L(17019));
                if (index >= _data.Count)
                    throw new BaseArgumentOutOfRangeException(A.PC.L(17008), index, A.PC.L(17076));
                return _data.Items[index];
            }
            set
            {
                if (index < 0)
                    throw new BaseArgumentOutOfRangeException(A.PC.L(17008), index, A.PC.L(17019));
                if (index >= _data.Count)
                    throw new BaseArgumentOutOfRangeException(A.PC.L(17008), index, A.PC.L(17076));
                // When unique, the value may only already sit at this same index.
                if (_data.IsUnique)
                    EnsureUnique(value, index);
                _data.Items[index] = value;
            }
        }

        /// <summary>Indexer</summary>
        /// <param name="index">Index</param>
        /// <exception cref="BaseArgumentOutOfRangeException"> 
        /// Index &lt; 0 || Index &gt;= Count</exception>
        /// <exception cref="InvalidOperationException">
        /// <see cref="IsUnique"/> is true and non-unique element was detected</exception>
        Object IList.this[Int32 index]
        {
            get { return this[index]; }
            set { this[index] = (ILoader) value; }
        }

        /// <summary>Root object (this instance)</summary>
        public Object SyncRoot { get { return _data; } }

        /// <summary>Adds one object</summary>
        /// <param name="value">Object to add</param>
        /// <returns>Index of added item or -1 if it was already in list</returns>
        /// <exception cref="InvalidOperationException">
        /// <see cref="IsUnique"/> is true and non-unique element was detected</exception>
        public virtual Int32 Add(ILoader value)
        {
            // Add refuses a loader whose Name is already registered and returns -1 instead of
            // throwing; because value.Name is read first, a null value throws here.
            if (FindLoader(value.Name) != null)
                return -1;
            if (_data.IsUnique)
                EnsureUnique(value);
            Int32 index = _data.Count;
            // Capacity grows only when the array is full, by the doubling rule in
            // ValidateCapacity.
            if (index == _data.Items.Length)
                _data.ValidateCapacity(index + 1);
            _data.Items[index] = value;
            // The post-increment returns the index the item was placed at, then grows Count.
            return _data.Count++;
        }

        /// <summary>Adds one object</summary>
        /// <param name="value">Object to add</param>
        /// <returns>Index of added item</returns>
        /// <exception cref="InvalidOperationException">
        /// <see cref="IsUnique"/> is true and non-unique element was detected</exception>
        Int32 IList.Add(Object value)
        {
            return Add((ILoader) value);
        }

        /// <summary>Adds items from another collection to the end of this list</summary>
        /// <param name="collection">Null not allowed</param>
        /// <exception cref="BaseArgumentNullException">
        /// Collection is null</exception>
        /// <exception cref="InvalidOperationException">
        /// <see cref="IsUnique"/> is true and non-unique element was detected</exception>
        public virtual void AddRange(LoaderList collection)
        {
            if (collection == null)
                throw new BaseArgumentNullException(A.PC.L(17143));
            AddRange(collection._data.Items, collection.Count);
        }

        /// <summary>Adds items from another array to the end of this list</summary>
        /// <param name="array">Null not allowed</param>
        /// <exception cref="BaseArgumentNullException">
        /// Array is null</exception>
        /// <exception cref="InvalidOperationException">
        /// <see cref="IsUnique"/> is true and non-unique element was detected</exception>
        public virtual void AddRange(ILoader[] array)
        {
            if (array == null)
                throw new BaseArgumentNullException(A.PC.L(17164));
            AddRange(array, array.Length);
        }

        /// <summary>Searches the entire sorted list for an item using <b>comparer</b></summary>
        /// <param name="value">Item to search for</param>
        /// <param name="comparer">Comparer to use</param>
        /// <returns>The index of the item, or a negative number if it was not found</returns>
        public Int32 BinarySearch(ILoader value, IComparer comparer)
        {
            // Only the first Count slots are searched; the list must already be sorted by the same
            // comparer for the result to mean anything.
            return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
        }

        /// <summary>Searches the sorted <b>index</b> range of length <b>count</b>
        /// for an item using <b>comparer</b></summary>
        /// <param name="index">Index of first element to search</param>
        /// <param name="count">Number of elements to search</param>
        /// <param name="value">Item to search for</param>
        /// <param name="comparer">Comparer to use</param>
        /// <returns>The index of the item, or a negative number if it was not found</returns>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// Index &lt; 0 || Count &lt; 0</exception>
        /// <exception cref="ArgumentException">
        /// Index and count do not denote a valid range of elements</exception>
        public Int32 BinarySearch(Int32 index, Int32 count, ILoader value, IComparer comparer)
        {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(A.PC.L(17008), index, A.PC.L(17019));
            if (count < 0)
                throw new BaseArgumentOutOfRangeException(A.PC.L(17175), count, A.PC.L(17019));
            if (index + count > _data.Count)
                throw new ArgumentException(A.PC.L(17186));
            return Array.BinarySearch(_data.Items, index, count, value, comparer);
        }

        /// <summary>Removes all items from the list</summary>
        public virtual void Clear()
        {
            if (_data.Count == 0)
                return;
            // Slots are cleared, not only Count reset, so removed loaders are no longer
            // referenced; capacity is kept.
            Array.Clear(_data.Items, 0, _data.Count);
            _data.Count = 0;
        }

        /// <summary>Returns the index of first occurance of item in entire list
        /// or -1 if list doesn't contain the item</summary>
        /// <param name="value">Item to search for</param>
        public Int32 IndexOf(ILoader value)
        {
            Int32 count = _data.Count;
            ILoader[] items = _data.Items;
            if (value == null)
            {
                for (Int32 index = 0; index < count; index++)
                    if (items[index] == null)
                        return index;
                return -1;
            }
            // Comparison uses the == operator on ILoader, which for an interface is reference
            // equality.
            for (Int32 index = 0; index < count; index++)
                if (value == items[index])
                    return index;
            return -1;
        }

        /// <summary>Returns the index of first occurance of item in entire list
        /// or -1 if list doesn't contain the item</summary>
        /// <param name="value">Item to search for</param>
        Int32 IList.IndexOf(Object value)
        {
            return IndexOf((ILoader) value);
        }

        /// <summary>Inserts an item at a specific point in the list</summary>
        /// <param name="index">Empty index at which to insert</param>
        /// <param name="value">Value to insert</param>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// Index &lt; 0 || Index &gt; Count</exception>
        /// <exception cref="InvalidOperationException">
        /// <see cref="IsUnique"/> is true and non-unique element was detected</exception>
        public virtual void Insert(Int32 index, ILoader value)
        {
            Int32 count = _data.Count;
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(A.PC.L(17008), index, A.PC.L(17019));
            // Index equal to Count is allowed and appends at the end.
            if (index > count)
                throw new BaseArgumentOutOfRangeException(A.PC.L(17008), index, A.PC.L(17273));
            if (_data.IsUnique)
                EnsureUnique(value);
            if (count == _data.Items.Length)
                _data.ValidateCapacity(count + 1);
            // Items from index on are shifted up one place to open the slot.
            if (index < count)
                Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
            _data.Items[index] = value;
            _data.Count++;
        }

        /// <summary>Inserts an item at a specific point in the list</summary>
        /// <param name="index">Empty index at which to insert</param>
        /// <param name="value">Value to insert</param>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// Index &lt; 0 || Index &gt; Count</exception>
        /// <exception cref="InvalidOperationException">
        /// <see cref="IsUnique"/> is true and non-unique element was detected</exception>
        void IList.Insert(Int32 index, Object value)
        {
            Insert(index, (ILoader) value);
        }

        /// <summary>Preventing allowing write to the collection</summary>
        /// <exception cref="BaseArgumentNullException">
        /// Collection is null</exception>
        public static LoaderList ReadOnly(LoaderList collection)
        {
            if (collection == null)
                throw new BaseArgumentNullException(A.PC.L(17143));
            // The returned view wraps this list's own data, so changes made through the original
            // show through it.
            return new ReadOnlyList(collection._data);
        }

        /// <summary>Removes specified item</summary>
        /// <remarks>Essentially removes the item at IndexOf index</remarks>
        /// <param name="value">Value to remove</param>
        public void Remove(ILoader value)
        {
            Int32 index = IndexOf(value);
            if (index >= 0)
                RemoveAt(index);
        }

        /// <summary>Removes specified item</summary>
        /// <remarks>Essentially removes the item at IndexOf index</remarks>
        /// <param name="value">Value to remove</param>
        void IList.Remove(Object value)
        {
            Remove((ILoader) value);
        }

        /// <summary>Removes the specified index entirely</summary>
        /// <param name="index">Index of the element to remove</param>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// Index &lt; 0 || Index &gt;= Count</exception>
        public virtual void RemoveAt(Int32 index)
        {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(A.PC.L(17008), index, A.PC.L(17019));
            if (index >= _data.Count)
                throw new BaseArgumentOutOfRangeException(A.PC.L(17008), index, A.PC.L(17076));
            Int32 lastIndex;
            ILoader[] items;
            // Count is reduced first; lastIndex then names the slot that becomes free after
            // shifting down.
            lastIndex = --_data.Count;
            items = _data.Items;
            if (index < lastIndex)
                Array.Copy(items, index + 1, items, index, lastIndex - index);
            // The freed last slot is nulled so the removed loader is not kept alive.
            items[lastIndex] = null;
        }

        /// <summary>Removes <b>count</b> elements from index <b>index</b></summary>
        /// <param name="index">Index of first element to remove</param>
        /// <param name="count">Number of elements to remove</param>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// Index &lt; 0 || Count &lt; 0</exception>
        /// <exception cref="ArgumentException">
        /// Index and count do not denote a valid range of elements</exception>
        public virtual void RemoveRange(Int32 index, Int32 count)
        {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(A.PC.L(17008), index, A.PC.L(17019));
            if (count < 0)
                throw new BaseArgumentOutOfRangeException(A.PC.L(17175), count, A.PC.L(17019));
            if (index + count > _data.Count)
                throw new ArgumentException(A.PC.L(17186));

            if (count == 0)
                return;

            // For example, removing 2 items at index 1 from 5 moves items 3 and 4 to 1 and 2, then
            // clears slots 3 and 4.
            _data.Count -= count;
            if (index < _data.Count)
                Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
            Array.Clear(_data.Items, _data.Count, count);
        }

        /// <summary>Reverses the elements in entire list</summary>
        public virtual void Reverse()
        {
            if (1 < _data.Count)
                Array.Reverse(_data.Items, 0, _data.Count);
        }

        /// <summary>Reverses the elements in <b>index</b> range
        /// of length <b>count</b></summary>
        /// <param name="index">Index of first element to reverse</param>
        /// <param name="count">Number of elements to reverse</param>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// Index &lt; 0 || Count &lt; 0</exception>
        /// <exception cref="ArgumentException">
        /// Index and count do not denote a valid range of elements</exception>
        public virtual void Reverse(Int32 index, Int32 count)
        {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(A.PC.L(17008), index, A.PC.L(17019));
            if (count < 0)
                throw new BaseArgumentOutOfRangeException(A.PC.L(17175), count, A.PC.L(17019));
            if (index + count > _data.Count)
                throw new ArgumentException(A.PC.L(17186));

            // Ranges of fewer than two items are left alone.
            if (1 < count && 1 < _data.Count)
                Array.Reverse(_data.Items, index, count);
        }

        /// <summary>Sorts the elements in entire list using default comparer</summary>
        public virtual void Sort()
        {
            if (1 < _data.Count)
                Array.Sort<ILoader>(_data.Items, 0, _data.Count);
        }

        /// <summary>Sorts the elements in entire list using <b>comparer</b></summary>
        /// <param name="comparer">Null not allowed</param>
        public virtual void Sort(IComparer comparer)
        {
            if (1 < _data.Count)
                Array.Sort(_data.Items, 0, _data.Count, comparer);
        }

        /// <summary>Sorts the elements in <b>index</b> range
        /// of length <b>count</b> using <b>comparer</b></summary>
        /// <param name="index">Index of first element to sort</param>
        /// <param name="count">Number of elements to sort</param>
        /// <param name="comparer">Null not allowed</param>
        /// <exception cref="BaseArgumentOutOfRangeException">
        /// Index &lt; 0 || Count &lt; 0</exception>
        /// <exception cref="ArgumentException">
        /// Index and count do not denote a valid range of elements</exception>
        public virtual void Sort(Int32 index, Int32 count, IComparer comparer)
        {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException(A.PC.L(17008), index, A.PC.L(17019));
            if (count < 0)
                throw new BaseArgumentOutOfRangeException(A.PC.L(17175), count, A.PC.L(17019));
            if (index + count > _data.Count)
                throw new ArgumentException(A.PC.L(17186));

            if (1 < count && 1 < _data.Count)
                Array.Sort(_data.Items, index, count, comparer);
        }

        /// <summary>Copies entire collection to new array</summary>
        public ILoader[] ToArray()
        {
            var temp = new ILoader[_data.Count];
            Array.Copy(_data.Items, temp, _data.Count);
            return temp;
        }

        /// <summary>
        /// Free memory not used
        /// </summary>
        public virtual void TrimToSize()
        {
            // Shrinks the array to exactly Count slots, except an empty list keeps 16.
            _data.ValidateCapacityExact(_data.Count);
        }
        
        #endregion

        #region ICloneable Members

        /// <summary>Clones this instance</summary>
        /// <remarks>The returned instance won't be read-only 
        /// regardless of the state of current instance</remarks>
        public virtual Object Clone()
        {
            // The copy is an ordinary writable list even if this one is read-only; IsUnique is
            // carried over.
            var copy = new LoaderList(_data.Count);
            Array.Copy(_data.Items, 0, copy._data.Items, 0, _data.Count);
            copy._data.Count = _data.Count;
            copy._data.IsUnique = _data.IsUnique;
            return copy;
        }

        #endregion

        #region IEnumerable Members

        /// <summary>Returns an enumerator over entire collection</summary>
        public ILoaderEnumerator GetEnumerator()
        {
            return new Enumerator(_data);
        }

        /// <summary>Returns an enumerator over entire collection</summary>
        IEnumerator IEnumerable.GetEnumerator()
        {
            // The enumerator returned shares the live data, so modifying the list while
            // enumerating throws on the next MoveNext.
            return (IEnumerator)GetEnumerator();
        }
        #endregion

        #region Other members

        /// <summary>Determines whether the list contains the element</summary>
        /// <param name="value">Item to look for</param>
        public Boolean Contains(ILoader value)
        {
            return (IndexOf(value) >= 0);
        }

        /// <summary>Determines whether the list contains the element</summary>
        /// <param name="value">Item to look for</param>
        Boolean IList.Contains(Object value)
        {
            return Contains((ILoader) value);
        }

        /// <summary>Copies entire collection to one-dimensional array</summary>
        /// <param name="array">Array to store items</param>
        /// <exception cref="BaseArgumentNullException">
        /// Array is null</exception>
        /// <exception cref="ArgumentException">
        /// Array is multi-dimensional</exception>
        public void CopyTo(ILoader[] array)
        {
            CopyTo(array, 0);
        }

        /// <summary>Copies entire collection to one-dimensional array
        /// starting at specified index</summary>
        /// <param name="array">Array to store to items</param>
        /// <param name="arrayIndex">Target array index to start copying to</param>
        /// <exception cref="BaseArgumentNullException">
        /// Array is null</exception>
        /// <exception cref="ArgumentException">
        /// Array is multi-dimensional or there is not enough room
        /// to fit the collection starting at <b>arrayIndex</b></exception>
        public void CopyTo(ILoader[] array, Int32 arrayIndex)
        {
            ((ICollection) this).CopyTo(array, arrayIndex);
        }

        /// <summary>Copies entire collection to one-dimensional array
        /// starting at specified index</summary>
        /// <param name="array">Array to store items</param>
        /// <param name="arrayIndex">Target array index to start copying to</param>
        void ICollection.CopyTo(Array array, Int32 arrayIndex)
        {
            // Validate allows an empty list at index 0 even for an empty target array, and
            // otherwise requires room for all Count items from arrayIndex on.
            _data.Validate(array, arrayIndex);
            Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
        }
        #endregion

        /// <summary>
        /// Composes a string suitable for populating a supported filters box in an open file dialog box.  Insures 
        /// each extension only appears once in this list of filters by checking the dictionary first, before adding
        /// it to the supported filters dialog, and adding each individual filter description and extensions to the
        /// applications dictionary.
        /// </summary>
        /// <returns>A the composed string of open file dialog filters.</returns>
        public string ComposeOpenFilter()
        {
            // Two filter sections are built: one entry listing every extension, then one entry per
            // file type description, followed by a final catch-all entry.
            Int32 count = _data.Count;
            ILoader[] items = _data.Items;
            StringBuilder supportedFileTypes = new StringBuilder(ResourceHelper.GetString(A.PC.L(11881)));
            supportedFileTypes.Append(A.PC.L(18632));
            StringBuilder everything = new StringBuilder();

            for(int i = 0; i < count; i++)
            {
                // Null loaders, null type lists and descriptions without extensions are skipped
                // and add nothing to either section.
                if (items[i] != null)
                {
                    if (items[i].SupportedFileTypes != null)
                    {
                        foreach (IFileTypeDescription description in items[i].SupportedFileTypes)
                        {
                            String[] extensions = description.Extensions;
                            if ((extensions != null) && (extensions.Length > 0))
                            {
                                // Separators go between entries only, so the first description
                                // does not start with one.
                                if (everything.Length != 0)
                                {
                                    everything.Append(A.PC.L(18632));
                                }
                                everything.Append(description.Description);
                                everything.Append(A.PC.L(18632));
                                for (Int32 k = 0; k < extensions.Length; k++)
                                {
                                    everything.Append(k == 0 ? A.PC.L(18635) : A.PC.L(17708));
                                    everything.Append(extensions[k]);

                                    supportedFileTypes.Append(A.PC.L(18635));
                                    supportedFileTypes.Append(extensions[k]);
                                    supportedFileTypes.Append(A.PC.L(18638));
                                }
                            }
                        }
                    }
                }
            }
            // The combined extension list ends with a trailing ';' after its last extension; it is
            // removed so the list ends on an extension.
            if (supportedFileTypes[supportedFileTypes.Length - 1] == ';')
                supportedFileTypes.Remove(supportedFileTypes.Length - 1, 1);
            supportedFileTypes.Append(A.PC.L(18632));
            everything.Append(A.PC.L(18632));
            everything.Append(ResourceHelper.GetString(A.PC.L(11838)));
            everything.Append(A.PC.L(18641));

            return supportedFileTypes.ToString() + everything.ToString();
        }

        /// <summary>Returns the instance of the currently registered Loader with the passed name.</summary>
        /// <param name="loaderName">The name of the loader to find.</param>
        /// <returns>The loader if a match is found, null otherwise.</returns>
        public ILoader FindLoader(string loaderName)
        {
            // A null or empty name never matches, even if a loader has such a name.
            if ((loaderName == null) || (loaderName.Length == 0))
            {
                return null;
            }
            Int32 count = _data.Count;
            ILoader[] items = _data.Items;
            for (int i = 0; i < count; i++)
            {
                if (items[i] != null)
                {
                    // Names match with ordinal, case-sensitive comparison, and the first match in
                    // list order is returned.
                    if (items[i].Name == loaderName)
                    {
                        return items[i];
                    }
                }
            }
            return null;
        }

        /// <summary>Registers the instance of ILoader to the list of Loaders associated with the host application.
        /// Nothing is done if a loader with the same Name is already registered.
        /// </summary>
        /// <param name="loader">The loader to register with the application.</param>
        /// <exception cref="BaseArgumentNullException">If loader is null.</exception>
        public void RegisterLoader(ILoader loader)
        {
            if (loader == null)
            {
                throw new BaseArgumentNullException(A.PC.L(18650));
            }
            // Re-registering a name that is already present is silently ignored, so the first
            // loader with a name stays registered.
            if (FindLoader(loader.Name) != null)
            {
                return;
            }

            Add(loader);
        }

        /// <summary>Unregisters the loader with the given Name from the list of Loaders associated 
        /// with the host application.</summary>
        /// <param name="loaderName">The name of the ILoader to unregister.</param>
        /// <returns>The loader unregistered, or null if no loader has that name.</returns>
        /// <exception cref="BaseArgumentNullException">If loaderName is null or empty.</exception>
        public ILoader UnregisterLoader(string loaderName)
        {
            if ((loaderName == null) || (loaderName.Length == 0))
            {
                // An empty name is rejected with the same null-argument exception as a null one.
                throw new BaseArgumentNullException(A.PC.L(18663));
            }

            ILoader loader = FindLoader(loaderName);
            if (loader == null)
            {
                return null;
            }

            // Removal is by reference through IndexOf, so the loader found by name is the one
            // removed.
            Remove(loader);
            return loader;
        }

        #region Helpers

        // validate & add multiple values at once
        private void AddRange(ILoader[] array, Int32 arrayCount)
        {
            // Nothing is validated or copied when the count is zero, so an empty source never
            // throws for uniqueness.
            if (arrayCount == 0)
                return;
            // validate all items first
            if (_data.IsUnique)
                for (Int32 index = 0; index < arrayCount; index++)
                {
                    EnsureUnique(array[index]);
                    for (Int32 j = 0; j < index; j++)
                        if (array[index] == array[j])
                            throw new NotSupportedException(A.PC.L(17423));
                }
            // Growth happens at most once, to at least Count + arrayCount slots.
            if ((_data.Count + arrayCount) > _data.Items.Length)
                _data.ValidateCapacity(_data.Count + arrayCount);
            Array.Copy(array, 0, _data.Items, _data.Count, arrayCount);
            _data.Count += arrayCount;
        }

        // ensures that all elements are unique
        private void EnsureUnique()
        {
            ILoader[] items = _data.Items;
            // Walks from the end; an item whose first occurrence lies earlier is a duplicate, so a
            // list of 0 or 1 items always passes.
            for (int i = _data.Count - 1; i > 0; i--)
                if (IndexOf(items[i]) < i)
                    throw new InvalidOperationException(A.PC.L(17332));
        }

        // ensures that the value doesn't exists in collection
        private void EnsureUnique(ILoader value)
        {
            // Duplicates found on insert throw NotSupportedException, while the whole-list check
            // above throws InvalidOperationException.
            if (IndexOf(value) >= 0)
                throw new NotSupportedException(A.PC.L(17423));
        }

        // ensures that value exists only at the specified index or doesn't exists at all
        private void EnsureUnique(ILoader value, Int32 index)
        {
            Int32 indexOf = IndexOf(value);
            if (indexOf >= 0)
                if (indexOf != index)
                    throw new NotSupportedException(A.PC.L(17423));
        }
        #endregion Helpers
    }
}
