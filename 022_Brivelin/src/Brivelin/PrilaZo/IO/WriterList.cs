using System;
using System.Collections;
using System.Text;
using NineRays.Obfuscator;

namespace Brivelin.PrilaZo.IO
{
    /// <summary>
    /// Represents a list of <see cref="IWriter"/> objects that can be accessed by index in an efficient manner.
    /// </summary>
    [Serializable]
    public class WriterList : IWriterList, IList, ICloneable
    {
        #region Private Data

        /// <summary>
        /// Every list state lives in this one object, so a read-only wrapper built on the same Data
        /// sees later changes made through the list that owns it.
        /// </summary>
        [ NotObfuscate ] private readonly Data _data;

        /// <summary>
        /// Shares the given storage rather than copying it; ReadOnly relies on this to build a live
        /// view.
        /// </summary>
        private WriterList(Data data)
        {
            _data = data;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="List"/> class that is empty and has the default initial capacity.
        /// </summary>
        public WriterList()
        {
            // The default constructor starts with DefaultCapacity slots, so the first 16 adds
            // never reallocate.
            _data = new Data();
            _data.Items = new IWriter[Data.DefaultCapacity];
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="List"/> class that is empty and has the specified initial capacity.
        /// </summary>
        /// <param name="capacity">The number of elements that the new list can initially store.</param>
        public WriterList(int capacity)
        {
            // A capacity of zero is accepted; the first add then grows the array to
            // DefaultCapacity.
            if(capacity < 0)
            {
                throw new BaseArgumentOutOfRangeException("capacity", capacity, Res.Get(Strings.NonNegNumRequired));
            }

            _data = new Data();
            _data.Items = new IWriter[capacity];
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="List"/> class that contains elements copied from the specified <see cref="List"/> and that has sufficient capacity to accommodate the number of elements copied.
        /// </summary>
        /// <param name="collection">The <see cref="List"/> whose elements are copied to the new list.</param>
        public WriterList(WriterList collection)
        {
            if(collection == null)
            {
                throw new BaseArgumentNullException("collection");
            }

            _data = new Data();
            // Capacity equals the source count exactly, so the copy needs no growth. The IsUnique
            // setting of the source is not carried over.
            _data.Items = new IWriter[collection.Count];
            // Only the first Count slots of the source are copied; spare capacity beyond them is
            // ignored.
            InternalAddRange(collection._data.Items, collection.Count);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="List"/> class that contains elements copied from the specified array and that has sufficient capacity to accommodate the number of elements copied.
        /// </summary>
        /// <param name="array">The array whose elements are copied to the new list.</param>
        public WriterList(IWriter[] array)
        {
            if(array == null)
            {
                throw new BaseArgumentNullException("array");
            }

            _data = new Data();
            // The new list is sized to the array length and takes every slot, nulls included.
            _data.Items = new IWriter[array.Length];
            InternalAddRange(array, array.Length);
        }

        #endregion

        /// <summary>
        /// Gets or sets the number of elements that the <see cref="List"/> can contain.
        /// </summary>
        /// <value>The number of elements that the <see cref="List"/> can contain.</value>
        public virtual int Capacity
        {
            get
            {
                return _data.Items.Length;
            }
            set
            {
                // Shrinking below Count would drop live writers, so it is refused and Items stays
                // unchanged.
                if(value < _data.Count)
                {
                    throw new BaseArgumentOutOfRangeException("value", value, Res.Get(Strings.CapacityTooSmall));
                }
                // SetCapacity with the current length returns at once; any other value reallocates
                // and copies the first Count items.
                _data.SetCapacity(value);
            }
        }

        /// <summary>
        /// Gets the number of elements actually contained in the <see cref="List"/>.
        /// </summary>
        /// <value>The number of elements actually contained in the <see cref="List"/>.</value>
        public int Count
        {
            get
            {
                return _data.Count;
            }
        }

        /// <summary>
        /// Gets a value indicating whether the <see cref="List"/> has a fixed size.
        /// </summary>
        /// <value><see langword="true"/> if the <see cref="List"/> has a fixed size; otherwise, <see langword="false"/>.</value>
        /// <remarks>
        /// A collection with a fixed size does not allow elements to be :removed once the collection is created.
        /// Note that this is very different from <see cref="IReadOnlyCollection.IsReadOnly"/>, which does not
        /// allow adding, removing or modifying items of the collection, but allows such operations on the underlying
        /// collection, if any.
        /// <para/>
        /// This implementation always return <see langword="false"/>.
        /// </remarks>
        public virtual bool IsFixedSize
        {
            // Always false here; only the wrapper returned by ReadOnly reports true.
            get { return false; }
        }

        /// <summary>
        /// Gets a value indicating whether the <see cref="List"/> is read-only.
        /// </summary>
        /// <value><see langword="true"/> if the <see cref="List"/> is read-only; otherwise, <see langword="false"/>.</value>
        /// <remarks>
        /// A collection that is read-only does not allow the addition, removal, or modification of elements after the 
        /// collection is created. Note that read-only collections are not necessarily immutable.
        /// This implementation always return <see langword="false"/>.
        /// </remarks>
        public virtual bool IsReadOnly
        {
            get { return false; }
        }

        /// <summary>
        /// Gets a value indicating whether access to the <see cref="List"/> is synchronized (thread safe).
        /// </summary>
        /// <value>
        /// <see langword="true"/> if access to the <see cref="List"/> is synchronized (thread safe); otherwise, <see langword="false"/>.
        /// </value>
        /// <remarks>
        /// When this property is <see langword="false"/>, enumerating through a collection is intrinsically not a thread-safe procedure.
        /// Even when a collection is synchronized, other threads can still modify the collection,
        /// which causes the enumerator to throw an exception. 
        /// To guarantee thread safety during enumeration, you can either lock the collection during the entire enumeration,
        /// or catch the exceptions resulting from changes made by other threads.
        /// <para/>
        /// For thread safety, the recommended way is to use the <see cref="SyncRoot"/> property to lock the collection
        /// while performing any modifications, not only during enumerations.
        /// Note that it is further recommended to wrap all of your accesses to the 
        /// collection in a thread-safe wrapper class instead of using locks everywhere.
        /// <para/>
        /// This implementation always return <see langword="false"/>.
        /// </remarks>
        public bool IsSynchronized
        {
            // No locking is done inside the list. Callers that share it across threads must lock
            // SyncRoot themselves.
            get { return false; }
        }

        /// <summary>
        /// Gets or sets a value indicating whether objects of this collection are unique.
        /// </summary>
        /// <value><see langword="true"/> when the collection should check for and prevent double registration of
        /// the same object instance; otherwise, <see langword="false"/>.</value>
        /// <exception cref="InvalidOperationException">
        /// Setting <see cref="IsUnique"/> to <see langword="true"/> while the collection contains two or more
        /// references to the same object. The value remains unchanged.
        /// </exception>
        /// <exception cref="NotSupportedException"><see cref="IReadOnlyCollection.IsReadOnly"/> is <see langword="true"/>.</exception>
        /// <exception cref="NotSupportedException">Attempt to add or assign a duplicate object to the collection</exception>
        public virtual bool IsUnique
        {
            get
            {
                return _data.IsUnique;
            }
            set
            {
                // Setting the same value again skips the full duplicate scan.
                if(value == _data.IsUnique)
                {
                    return;
                }
                // Turning the check on first verifies the current items and throws if two slots
                // hold the same reference. The flag changes only if that check passes.
                if(value)
                {
                    CheckUnique();
                }
                _data.IsUnique = value;
            }
        }

        /// <summary>
        /// Gets or sets the element at the specified index.
        /// </summary>
        /// <value>The element at the specified index.</value>
        /// <param name="index">The zero-based index of the element to get or set.</param>
        /// <exception cref="IndexOutOfRangeException">
        /// <paramref name="index"/> is less than zero.-or- <paramref name="index"/> is equal to or greater than <see cref="List.Count"/>.
        /// </exception>
        /// <exception cref="InvalidOperationException">The list is read-only or has a fixed size.</exception>
        public virtual IWriter this[int index]
        {
            get
            {
                // Bounds are checked against Count, not against capacity, so spare slots beyond
                // Count are never exposed.
                if(index < 0)
                {
                    throw new BaseArgumentOutOfRangeException("index", index, Res.Get(Strings.NonNegNumRequired));
                }
                if(index >= _data.Count)
                {
                    throw new BaseArgumentOutOfRangeException("index", index, Res.Get(Strings.BadIndex));
                }

                return _data.Items[index];
            }
            set
            {
                if(index < 0)
                {
                    throw new BaseArgumentOutOfRangeException("index", index, Res.Get(Strings.NonNegNumRequired));
                }
                if(index >= _data.Count)
                {
                    throw new BaseArgumentOutOfRangeException("index", index, Res.Get(Strings.BadIndex));
                }
                // Assigning a writer to the slot it already occupies passes the check; only a copy
                // at another index is refused.
                if(_data.IsUnique)
                {
                    CheckUnique(value, index);
                }

                _data.Items[index] = value;
            }
        }

        object IList.this[int index]
        {
            get
            {
                return this[index];
            }
            set
            {
                // A value that is not an IWriter makes this cast throw InvalidCastException before
                // any bounds check.
                this[index] = (IWriter)value;
            }
        }

        /// <summary>
        /// Gets an object that can be used to synchronize access to the <see cref="List"/>.
        /// </summary>
        /// <value>An object that can be used to synchronize access to the <see cref="List"/>.</value>
        /// <remarks>
        /// <para>
        /// This property is meaningful only in a derived collection that implements the <see cref="System.Collections.ICollection.IsSynchronized"/> property, such as <see cref="Queue"/> and <see cref="Stack"/>.
        /// In collections that do not provide a publicly accessible <see cref="System.Collections.ICollection.IsSynchronized"/> property,
        /// the lock statement provided by some programming languages can be used in place of explicit locking.
        /// </para>
        /// <para>
        /// This implementation returns the internal storage object of the list.
        /// </para>
        /// </remarks>
        public object SyncRoot
        {
            // The lock object is the shared Data instance, so a read-only wrapper and its source
            // lock on the same object.
            get { return _data; }
        }

        /// <summary>
        /// Adds an object to the end of the <see cref="List"/>.
        /// </summary>
        /// <param name="value">The object to be added to the end of the <see cref="List"/>.</param>
        /// <returns>The zero-based index at which the <paramref name="value"/> has been added.</returns>
        /// <exception cref="NotSupportedException"><see cref="IReadOnlyCollection.IsReadOnly"/> is <see langword="true"/>.</exception>
        /// <exception cref="NotSupportedException">Attempt to add or assign a duplicate object to the collection</exception>
        public virtual int Add(IWriter value)
        {
            // Name-based lookup runs before the reference check. A writer whose name is already
            // present is not added, and -1 is returned instead of throwing. A null value throws
            // here, because its Name is read.
            if(FindWriter(value.Name) != null)
            {
                return -1;
            }

            if(_data.IsUnique)
            {
                CheckUnique(value);
            }

            var size = _data.Count;
            // Growth happens only when every slot is full. EnsureCapacity doubles the length, so a
            // full 16-slot array becomes 32.
            if(size == _data.Items.Length)
            {
                _data.EnsureCapacity(size + 1);
            }
            _data.Items[size] = value;
            // The post-increment returns the index just written (the old Count) and then grows
            // Count by one.
            return _data.Count++;
        }

        int IList.Add(object value)
        {
            return Add((IWriter)value);
        }

        /// <summary>
        /// Adds the elements of the specified collection to the end of the <see cref="List"/>.
        /// </summary>
        /// <param name="collection">The <see cref="List"/> whose elements should be added to the end of the current collection.</param>
        /// <exception cref="InvalidOperationException"><see cref="IReadOnlyCollection.IsReadOnly"/> is <see langword="true"/>.</exception>
        /// <exception cref="NotSupportedException">Attempt to add or assign a duplicate object to the collection</exception>
        public virtual void AddRange(WriterList collection)
        {
            if(collection == null)
            {
                throw new BaseArgumentNullException("collection");
            }

            // The source's Count is passed so that its unused trailing slots are not appended.
            InternalAddRange(collection._data.Items, collection.Count);
        }

        /// <summary>
        /// Adds the elements of an array to the end of this <see cref="List"/>.
        /// </summary>
        /// <param name="array">The array whose elements are to be added to the end of this <see cref="List"/>.</param>
        /// <exception cref="InvalidOperationException"><see cref="IReadOnlyCollection.IsReadOnly"/> is <see langword="true"/>.</exception>
        /// <exception cref="NotSupportedException">Attempt to add or assign a duplicate object to the collection</exception>
        public virtual void AddRange(IWriter[] array)
        {
            if(array == null)
            {
                throw new BaseArgumentNullException("array");
            }

            InternalAddRange(array, array.Length);
        }

        /// <summary>
        /// Searches the entire sorted <see cref="List"/> for an element using
        /// the specified comparer and returns the zero-based index of the element.
        /// </summary>
        /// <param name="value">The object to locate. The value can be <see langword="null"/> for reference types.</param>
        /// <param name="comparer">The <see cref="IComparer"/> implementation to use when comparing elements.<para/>
        /// -or-<para/>
        /// <see langword="null"/> to use the default comparer <see cref="Comparer.Default"/>.</param>
        /// <returns>The zero-based index of <paramref name="value"/> in the sorted <see cref="List"/>,
        /// if <paramref name="value"/> is found; otherwise, a negative number that is the bitwise
        /// complement of the index of the next element that is larger than <paramref name="value"/>
        /// or, if there is no larger element, the bitwise complement of <see cref="List.Count"/>.</returns>
        /// <remarks>
        /// If the collection is unsorted or an invalid <paramref name="comparer"/> is specified,
        /// the result can be unpredictable, or the function might raise an exception.
        /// </remarks>
        public int BinarySearch(IWriter value, IComparer comparer)
        {
            // The search is limited to the first Count slots; spare capacity holds nulls that
            // would break the ordering.
            return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
        }

        /// <summary>
        /// Searches a range of elements in the sorted <see cref="List"/> for an element
        /// using the specified comparer and returns the zero-based index of the element.
        /// </summary>
        /// <param name="index">The zero-based starting index of the range to search.</param>
        /// <param name="count">The length of the range to search.</param>
        /// <param name="value">The object to locate. The value can be <see langword="null"/> for reference types.</param>
        /// <param name="comparer">The <see cref="IComparer"/> implementation to use when comparing elements,
        /// or <see langword="null"/> to use the default comparer <see cref="Comparer.Default"/>.</param>
        /// <returns>The zero-based index of <paramref name="value"/> in the sorted <see cref="List"/>,
        /// if <paramref name="value"/> is found; otherwise, a negative number that is the bitwise
        /// complement of the index of the next element that is larger than <paramref name="value"/>
        /// or, if there is no larger element, the bitwise complement of <see cref="List.Count"/>.</returns>
        /// <exception cref="ArgumentOutOfRangeException">
        ///     <list type="bullet">
        ///     <item><paramref name="index"/> is less than zero.</item>
        ///     <item>-or-</item>
        ///     <item><paramref name="count"/> is less than zero.</item>
        ///     </list>
        /// </exception>
        /// <exception cref="ArgumentException">
        ///     <list type="bullet">
        ///     <item><paramref name="index"/> and <paramref name="count"/> do not denote a valid range in the <see cref="List"/>.</item>
        ///     </list>
        /// </exception>
        /// <remarks>
        /// If the collection is unsorted or an invalid <paramref name="comparer"/> is specified,
        /// the result can be unpredictable, or the function might raise an exception.
        /// </remarks>
        public int BinarySearch(int index, int count, IWriter value, IComparer comparer)
        {
            if(index < 0)
            {
                throw new BaseArgumentOutOfRangeException("index", index, Res.Get(Strings.NonNegNumRequired));
            }
            if(count < 0)
            {
                throw new BaseArgumentOutOfRangeException("count", count, Res.Get(Strings.NonNegNumRequired));
            }
            // Example: with Count 5, index 3 and count 2 are accepted, while index 3 and count 3
            // are refused.
            if(index + count > _data.Count)
            {
                throw new ArgumentException(Res.Get(Strings.OffsetAndLengthOutOfBounds));
            }

            return Array.BinarySearch(_data.Items, index, count, value, comparer);
        }

        /// <summary>
        /// Removes all elements from the <see cref="List"/>.
        /// </summary>
        /// <remarks>Count is set to 0.</remarks>
        /// <exception cref="NotSupportedException"><see cref="IReadOnlyCollection.IsReadOnly"/> is <see langword="true"/>.</exception>
        public virtual void Clear()
        {
            // An empty list returns early, so Array.Clear is never called with a zero length.
            if(_data.Count == 0)
            {
                return;
            }

            // Used slots are nulled so the list does not keep removed writers reachable. Capacity
            // is kept for reuse.
            Array.Clear(_data.Items, 0, _data.Count);
            _data.Count = 0;
        }

        /// <summary>
        /// Creates a shallow copy of the <see cref="List"/>.
        /// </summary>
        /// <returns>A shallow copy of the <see cref="List"/>.</returns>
        public virtual object Clone()
        {
            // The clone's capacity equals Count exactly; the uniqueness flag is copied separately
            // below.
            WriterList clone = new WriterList(_data.Count);

            Array.Copy(_data.Items, 0, clone._data.Items, 0, _data.Count);
            // Count is set by hand because Array.Copy fills only the storage and does not touch
            // Count.
            clone._data.Count = _data.Count;
            clone._data.IsUnique = _data.IsUnique;
            return clone;
        }

        /// <summary>
        /// Determines whether an element is in the <see cref="List"/>.
        /// </summary>
        /// <param name="value">The object to locate in the <see cref="List"/>. The value can be <see langword="null"/> for reference types.</param>
        /// <returns><see langword="true"/> if <paramref name="value"/> is found in the <see cref="List"/>; otherwise, <see langword="false"/>.</returns>
        public bool Contains(IWriter value)
        {
            return IndexOf(value) >= 0;
        }

        bool IList.Contains(object value)
        {
            return Contains((IWriter)value);
        }

        /// <summary>
        /// Copies the entire <see cref="List"/> to a compatible one-dimensional array,
        /// starting at the beginning of the target array.
        /// </summary>
        /// <param name="array">The one-dimensional <see cref="Array"/> that is the destination of the elements copied from <see cref="List"/>.</param>
        public void CopyTo(IWriter[] array)
        {
            ((ICollection)this).CopyTo(array, 0);
        }

        /// <summary>
        /// Copies the entire <see cref="List"/>
        /// to a compatible one-dimensional array,
        /// starting at the specified index of the target array.
        /// </summary>
        /// <param name="array">The one-dimensional <see cref="Array"/> that is the destination of the elements copied from <see cref="List"/>.</param>
        /// <param name="arrayIndex">The zero-based index in <paramref name="array"/> at which copying begins.</param>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <paramref name="arrayIndex"/> is less than zero.
        /// <para/>-or-<para/>
        /// <paramref name="arrayIndex"/> is equal to or greater than the <paramref name="array"/>.Length.
        /// </exception>
        /// <exception cref="ArgumentException">
        ///     <list type="bullet">
        ///     <item>The number of elements in the source <see cref="ICollection"/> is greater than
        ///     the available space from <paramref name="arrayIndex"/> to the end of the target array.</item>
        ///     <item>-or-</item>
        ///     <item>Type <paramref name="IWriter"/> cannot be cast automatically to the type of the target array.</item>
        ///     </list>
        /// </exception>
        public void CopyTo(IWriter[] array, int arrayIndex)
        {
            ((ICollection)this).CopyTo(array, arrayIndex);
        }

        void ICollection.CopyTo(Array array, int arrayIndex)
        {
            // Validation covers null, rank, the start index and the remaining room before anything
            // is copied, so a bad call leaves the target array untouched.
            _data.EnsureArrayIsCompatible(array, arrayIndex);
            Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
        }

        /// <summary>
        /// Returns an enumerator that iterates through the <see cref="List"/>.
        /// </summary>
        /// <returns>An enumerator that iterates through the <see cref="List"/>.</returns>
        public IWriterEnumerator GetEnumerator()
        {
            // The enumerator records Count now; any add or remove before its next MoveNext makes
            // that call throw.
            return new Enumerator(_data);
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return (IEnumerator)GetEnumerator();
        }

        /// <summary>
        /// Searches for the specified object and returns the zero-based index of
        /// the first occurrence within the entire <see cref="List"/> collection.
        /// </summary>
        /// <param name="value">The object to locate in the <see cref="List"/>. The value can be <see langword="null"/> for reference types.</param>
        /// <returns>The zero-based index of the first occurrence of <paramref name="value"/>
        /// in the <see cref="List"/>, if found; otherwise, -1.</returns>
        public int IndexOf(IWriter value)
        {
            int size = _data.Count;
            IWriter[] items = _data.Items;

            // Null is matched by a separate loop so a null slot can be found without calling
            // anything on the value.
            if(value == null)
            {
                for(int i = 0; i < size; i++)
                {
                    if(items[i] == null)
                    {
                        return i;
                    }
                }
                return -1;
            }

            for(int i = 0; i < size; i++)
            {
                // Comparison is by reference; two distinct writers that compare equal by value
                // both count as absent from each other.
                if(value == items[i])
                {
                    return i;
                }
            }
            return -1;
        }

        int IList.IndexOf(object value)
        {
            return IndexOf((IWriter)value);
        }

        /// <summary>
        /// Inserts an element into the <see cref="List"/> at the specified index.
        /// </summary>
        /// <param name="index">The zero-based index at which <paramref name="value"/> should be inserted.</param>
        /// <param name="value">The object to insert. The value can be <see langword="null"/> for reference types.</param>
        /// <exception cref="ArgumentOutOfRangeException"><paramref name="index"/> is less than zero.-or- <paramref name="index"/> is greater than <see cref="List.Count"/>.</exception>
        public virtual void Insert(int index, IWriter value)
        {
            int size = _data.Count;
            if(index < 0)
            {
                throw new BaseArgumentOutOfRangeException("index", index, Res.Get(Strings.NonNegNumRequired));
            }
            // Index may equal Count, which appends at the end.
            if(index > size)
            {
                throw new BaseArgumentOutOfRangeException("index", index, Res.Get(Strings.InsertOutOfBounds));
            }

            if(_data.IsUnique)
            {
                CheckUnique(value);
            }

            if(size == _data.Items.Length)
            {
                _data.EnsureCapacity(size + 1);
            }
            // Items at index and above shift one slot right. Example: with Count 3, inserting at 1
            // moves slots 1 and 2 to 2 and 3.
            if(index < size)
            {
                Array.Copy(_data.Items, index, _data.Items, index + 1, size - index);
            }
            // Insert does not check names, so unlike Add it can place a second writer with an
            // existing name.
            _data.Items[index] = value;
            _data.Count++;
        }

        void IList.Insert(int index, object value)
        {
            Insert(index, (IWriter)value);
        }

        /// <summary>
        /// Creates a wrapper for a <see cref="List"/> instance that can only be read.
        /// </summary>
        /// <param name="collection">The <see cref="List"/> instance to wrap.</param>
        /// <returns>A <see cref="List"/> wrapper object that operates only on the original collection.</returns>
        public static WriterList ReadOnly(WriterList collection)
        {
            if(collection == null)
            {
                throw new BaseArgumentNullException("collection");
            }

            // The wrapper shares storage with the source, so later changes to the source show
            // through it.
            return new FixedList(collection._data);
        }

        /// <summary>
        /// Removes the first occurrence of a specific object from the <see cref="List"/>.
        /// </summary>
        /// <param name="value">The object to remove from the <see cref="List"/>. The value can be <see langword="null"/> for reference types.</param>
        /// <exception cref="InvalidOperationException"><see cref="IReadOnlyCollection.IsReadOnly"/> is <see langword="true"/>.</exception>
        public void Remove(IWriter value)
        {
            // Only the first reference match is removed; other copies of the same reference stay.
            int index = IndexOf(value);

            if(index >= 0)
            {
                RemoveAt(index);
            }
        }

        void IList.Remove(object value)
        {
            Remove((IWriter)value);
        }

        /// <summary>
        /// Removes the element at the specified index of the <see cref="List"/>.
        /// </summary>
        /// <param name="index">The zero-based index of the element to remove.</param>
        /// <exception cref="IndexOutOfRangeException"><paramref name="index"/> is less than zero.-or- <paramref name="index"/> is equal to or greater than <see cref="List.Count"/>.</exception>
        public virtual void RemoveAt(int index)
        {
            int size = _data.Count;

            if(index < 0)
            {
                throw new BaseArgumentOutOfRangeException("index", index, Res.Get(Strings.NonNegNumRequired));
            }
            if(index >= size)
            {
                throw new BaseArgumentOutOfRangeException("index", index, Res.Get(Strings.BadIndex));
            }

            var data = _data;
            // Count drops first, so size becomes the index of the last live slot after the shift.
            size = --data.Count;
            var items = _data.Items;
            if(index < size)
            {
                // Later items move one slot left to close the gap. Example: with Count 4, removing
                // index 1 copies slots 2 and 3 into 1 and 2.
                Array.Copy(items, index + 1, items, index, size - index);
            }
            // The vacated last slot is nulled so it holds no stale reference.
            items[size] = default(IWriter);
        }

        /// <summary>
        /// Removes a range of elements from the <see cref="List"/>.
        /// </summary>
        /// <param name="index">The zero-based starting index of the range of elements to remove.</param>
        /// <param name="count">The number of elements to remove.</param>
        /// <exception cref="ArgumentOutOfRangeException">
        ///     <list type="bullet">
        ///     <item><paramref name="index"/> is less than zero.</item>
        ///     <item>-or-</item>
        ///     <item><paramref name="count"/> is less than zero.</item>
        ///     </list>
        /// </exception>
        /// <exception cref="ArgumentException"><paramref name="index"/> and <paramref name="count"/> do not denote a valid range of elements in the <see cref="List"/>.</exception>
        /// <exception cref="InvalidOperationException"><see cref="IReadOnlyCollection.IsReadOnly"/> is <see langword="true"/>.</exception>
        public virtual void RemoveRange(int index, int count)
        {
            if(index < 0)
            {
                throw new BaseArgumentOutOfRangeException("index", index, Res.Get(Strings.NonNegNumRequired));
            }
            if(count < 0)
            {
                throw new BaseArgumentOutOfRangeException("count", count, Res.Get(Strings.NonNegNumRequired));
            }
            if(index + count > _data.Count)
            {
                throw new ArgumentException(Res.Get(Strings.OffsetAndLengthOutOfBounds));
            }

            if(count > 0)
            {
                // Count is reduced first, so _data.Count - index below is exactly the number of
                // trailing items to move.
                _data.Count -= count;
                if(index < _data.Count)
                {
                    // Example: with Count 10, removing index 2 and count 3 makes Count 7 and moves
                    // the 5 items from slot 5 into slot 2.
                    Array.Copy(_data.Items, index + count, _data.Items, index,
                        _data.Count - index);
                }
                // The count slots now past the end still hold moved or removed references, so they
                // are nulled.
                Array.Clear(_data.Items, _data.Count, count);
            }
        }

        /// <summary>
        /// Reverses the order of the elements in the entire <see cref="List"/>.
        /// </summary>
        /// <exception cref="InvalidOperationException"><see cref="IReadOnlyCollection.IsReadOnly"/> is <see langword="true"/>.</exception>
        public virtual void Reverse()
        {
            if(_data.Count > 1)
            {
                Array.Reverse(_data.Items, 0, _data.Count);
            }
        }

        /// <summary>
        /// Reverses the order of the elements in the specified range.
        /// </summary>
        /// <param name="index">The zero-based starting index of the range to reverse.</param>
        /// <param name="count">The number of elements in the range to reverse.</param>
        /// <exception cref="ArgumentOutOfRangeException">
        ///     <list type="bullet">
        ///     <item><paramref name="index"/> is less than zero.</item>
        ///     <item>-or-</item>
        ///     <item><paramref name="count"/> is less than zero.</item>
        ///     </list>
        /// </exception>
        /// <exception cref="ArgumentException">
        ///     <list type="bullet">
        ///     <item><paramref name="index"/> and <paramref name="count"/> do not denote a valid range in the <see cref="List"/>.</item>
        ///     </list>
        /// </exception>
        /// <exception cref="InvalidOperationException"><see cref="IReadOnlyCollection.IsReadOnly"/> is <see langword="true"/>.</exception>
        public virtual void Reverse(int index, int count)
        {
            if(index < 0)
            {
                throw new BaseArgumentOutOfRangeException("index", index, Res.Get(Strings.NonNegNumRequired));
            }
            if(count < 0)
            {
                throw new BaseArgumentOutOfRangeException("count", count, Res.Get(Strings.NonNegNumRequired));
            }
            if(index + count > _data.Count)
            {
                throw new ArgumentException(Res.Get(Strings.OffsetAndLengthOutOfBounds));
            }

            // Ranges of zero or one item are already in order, so no call is made.
            if(count > 1 && _data.Count > 1)
            {
                Array.Reverse(_data.Items, index, count);
            }
        }

        /// <summary>
        /// Sorts the elements in the entire <see cref="List"/> using the <see cref="IComparer"/> interface implementation of each element.
        /// </summary>
        /// <exception cref="InvalidOperationException"><see cref="IReadOnlyCollection.IsReadOnly"/> is <see langword="true"/>.</exception>
        /// <remarks>
        /// This method uses the <see cref="Array.Sort(System.Array)"/> method, which uses the quick sort
        /// algorithm. This implementation performs an unstable sort; that is, if two elements are equal,
        /// their order might not be preserved. In contrast, a stable sort preserves the order of elements
        /// that are equal.
        /// </remarks>
        public virtual void Sort()
        {
            if(_data.Count > 1)
            {
                // Without a comparer, each writer must implement IComparable or the sort throws.
                Array.Sort(_data.Items, 0, _data.Count);
            }
        }

        /// <summary>
        /// Sorts the elements in the entire <see cref="List"/> using the specified comparer.
        /// </summary>
        /// <param name="comparer">The <see cref="IComparer"/> implementation to use
        /// when comparing elements, or <see langword="null"/> to use the default comparer <see cref="Comparer.Default"/>.</param>
        /// <exception cref="InvalidOperationException"><see cref="IReadOnlyCollection.IsReadOnly"/> is <see langword="true"/>.</exception>
        /// <exception cref="InvalidOperationException">
        /// The comparer is <see langword="null"/>, and the default comparer <see cref="Comparer.Default"/>
        /// cannot find implementation of <see cref="IComparable"/> for one or more elements in the list.
        /// </exception>
        /// <exception cref="ArgumentException">The implementation of <paramref name="comparer"/> caused an error during the sort.
        /// For example, <paramref name="comparer"/> might not return 0 when comparing an item with itself.</exception>
        /// <remarks>
        /// This method uses the <see cref="Array.Sort(System.Array,System.Collections.IComparer)"/> method, which uses the quick sort
        /// algorithm. This implementation performs an unstable sort; that is, if two elements are equal,
        /// their order might not be preserved. In contrast, a stable sort preserves the order of elements
        /// that are equal.
        /// </remarks>
        public virtual void Sort(IComparer comparer)
        {
            if(_data.Count > 1)
            {
                Array.Sort(_data.Items, 0, _data.Count, comparer);
            }
        }

        /// <summary>
        /// Sorts the elements in a range of elements in <see cref="List"/> using the specified comparer.
        /// </summary>
        /// <param name="index">The zero-based starting index of the range to sort.</param>
        /// <param name="count">The length of the range to sort.</param>
        /// <param name="comparer">The <see cref="IComparer"/> implementation to use when comparing elements, or <see langword="null"/> to use the default comparer <see cref="Comparer.Default"/>.</param>
        /// <exception cref="ArgumentOutOfRangeException">
        ///     <list type="bullet">
        ///     <item><paramref name="index"/> is less than zero.</item>
        ///     <item>-or-</item>
        ///     <item><paramref name="count"/> is less than zero.</item>
        ///     </list>
        /// </exception>
        /// <exception cref="ArgumentException">
        ///     <list type="bullet">
        ///     <item><paramref name="index"/> and <paramref name="count"/> do not denote a valid range of elements in the <see cref="List"/>.</item>
        ///     <item>-or-</item>
        ///     <item>The implementation of <paramref name="comparer"/> caused an error during the sort. For example, <paramref name="comparer"/> might not return 0 when comparing an item with itself.</item>
        ///     </list>
        /// </exception>
        /// <exception cref="InvalidOperationException">
        ///     <list type="bullet">
        ///     <item><see cref="IReadOnlyCollection.IsReadOnly"/> is <see langword="true"/>.</item>
        ///     <item>-or-</item>
        ///     <item><paramref name="comparer"/> is <see langword="null"/>, and the default comparer <see cref="Comparer.Default"/> cannot find implementation of <see cref="IComparable"/> for one or more elements in the list.</item>
        ///     </list>
        /// </exception>
        /// <remarks>
        /// This method uses the <see cref="Array.Sort(System.Array,System.Collections.IComparer)"/> method, which uses the quick sort
        /// algorithm. This implementation performs an unstable sort; that is, if two elements are equal,
        /// their order might not be preserved. In contrast, a stable sort preserves the order of elements
        /// that are equal.
        /// </remarks>
        public virtual void Sort(int index, int count, IComparer comparer)
        {
            if(index < 0)
            {
                throw new BaseArgumentOutOfRangeException("index", index, Res.Get(Strings.NonNegNumRequired));
            }
            if(count < 0)
            {
                throw new BaseArgumentOutOfRangeException("count", count, Res.Get(Strings.NonNegNumRequired));
            }
            if(index + count > _data.Count)
            {
                throw new ArgumentException(Res.Get(Strings.OffsetAndLengthOutOfBounds));
            }

            if(count > 1 && _data.Count > 1)
            {
                Array.Sort(_data.Items, index, count, comparer);
            }
        }

        /// <summary>
        /// Copies the elements of the <see cref="List"/> to a new array.
        /// </summary>
        /// <returns>An array containing copies of the elements of the <see cref="List"/>.</returns>
        public IWriter[] ToArray()
        {
            IWriter[] array = new IWriter[_data.Count];
            // The result has exactly Count items, with no spare capacity.
            Array.Copy(_data.Items, array, _data.Count);
            return array;
        }

        /// <summary>
        /// Sets the capacity to the actual number of elements in the <see cref="List"/>.
        /// </summary>
        /// <exception cref="InvalidOperationException"><see cref="IReadOnlyCollection.IsReadOnly"/> is <see langword="true"/>.</exception>
        /// <remarks>
        /// This method can be used to minimize a collection's memory overhead
        /// if no new elements will be added to the collection.
        /// The cost of reallocating and copying a large <see cref="List"/> can be considerable, however,
        /// so the TrimToSize method should be used only when ready.
        /// </remarks>
        public virtual void TrimToSize()
        {
            // On an empty list the storage is replaced by a fresh DefaultCapacity array instead of
            // a zero-length one.
            _data.SetCapacity(_data.Count);
        }

        /// <summary>
        /// Composes save filter of all distinct writers stored in this list.
        /// </summary>
        /// <param name="addAllFilesFilter">
        /// Indicates whether the '*.*' wildcard filter should be added to the processing list
        /// </param>
        /// <returns>String representing save filter</returns>
        public string ComposeSaveFilter(bool addAllFilesFilter)
        {
            // Only the first Count slots are read; the array beyond them may hold nulls from
            // earlier removals.
            int size = _data.Count;
            IWriter[] items = _data.Items;

            StringBuilder sb = new StringBuilder();
            var filtersAdded = 0;

            for(var writerIndex = 0; writerIndex < size; writerIndex++)
            {
                var writer = items[writerIndex];
                // Null slots and writers without file types contribute nothing, so they are
                // skipped without counting toward filtersAdded.
                if(writer == null)
                {
                    continue;
                }
                if(writer.SupportedFileTypes == null)
                {
                    continue;
                }
                foreach(var fileDesc in writer.SupportedFileTypes)
                {
                    var extensions = fileDesc.Extensions;
                    // A file type without extensions gives no filter entry, which keeps every
                    // description paired with at least one pattern.
                    if(extensions == null || extensions.Length == 0)
                    {
                        continue;
                    }
                    // The separator goes before every entry except the first, so the result never
                    // starts with a separator.
                    if(filtersAdded > 0)
                    {
                        sb.Append(Strings.StringsArray[520]);
                    }
                    filtersAdded ++;
                    sb.Append(fileDesc.Description);
                    sb.Append(Strings.StringsArray[520]);
                    // The first extension has its own prefix; each later one is joined with a
                    // semicolon and a space.
                    for(var extIndex = 0; extIndex < extensions.Length; extIndex++)
                    {
                        sb.Append(extIndex == 0 ? Strings.StringsArray[521] : CyUtilStrings.SemicolonWithSpace);
                        sb.Append(extensions[extIndex]);
                    }
                }
            }

            if(addAllFilesFilter)
            {
                // The all-files entry needs a leading separator only when some writer entry came
                // before it. With no writers it stands alone.
                if(filtersAdded > 0)
                {
                    sb.Append(Strings.StringsArray[520]);
                }
                sb.Append(ResourceHelper.GetString(Strings.StringsArray[522]));
                sb.Append(Strings.StringsArray[523]);
            }
            return sb.ToString();
        }

        /// <summary>
        /// Tries to find registered writer with a specified name (identifier).
        /// </summary>
        /// <param name="writerName">Name of writer to get</param>
        /// <returns>Writer of specified name registered in this collection or <see langword="null"/> if writer has not been found</returns>
        public IWriter FindWriter(string writerName)
        {
            // Null or empty names never match, so writers without a name cannot be found by name.
            if(string.IsNullOrEmpty(writerName))
            {
                return null;
            }

            int size = _data.Count;
            IWriter[] items = _data.Items;

            for(int i = 0; i < size; i++)
            {
                var item = items[i];
                if(item == null)
                {
                    continue;
                }
                // Names are compared with ordinal, case-sensitive string equality.
                if(item.Name == writerName)
                {
                    return item;
                }
            }

            return null;
        }

        /// <summary>
        /// Registers a writer. If writer is already registered no action performed.
        /// </summary>
        /// <param name="writer">Writer to register</param>
        public void RegisterWriter(IWriter writer)
        {
            // Null is refused here, while Add would fail later on reading Name.
            if(writer == null)
            {
                throw new BaseArgumentNullException(Strings.StringsArray[524]);
            }

            // This repeats the name check inside Add; a writer whose name is already registered is
            // ignored without an error.
            if(FindWriter(writer.Name) != null)
            {
                return;
            }
            var addResult = Add(writer);
        }

        /// <summary>
        /// Removes a registered writer. If writer is not registered null is returned.
        /// </summary>
        /// <param name="writerName">Name of writer to unregister</param>
        /// <returns>Writer unregistered by call or <see langword="null"/> if such writer has not been found</returns>
        public IWriter UnregisterWriter(string writerName)
        {
            // Unlike FindWriter, an empty or null name throws here instead of returning null.
            if(string.IsNullOrEmpty(writerName))
            {
                throw new BaseArgumentNullException(Strings.StringsArray[525]);
            }

            var writer = FindWriter(writerName);
            if (writer == null)
            {
                return null;
            }

            // The instance found by name is removed by reference, so exactly that registered
            // writer leaves the list.
            Remove(writer);
            return writer;
        }

        #region Utility Methods

        private void InternalAddRange(IWriter[] array, int count)
        {
            // Returning early on zero skips the uniqueness check and the capacity handling.
            if(count == 0)
            {
                return;
            }
            // Every incoming writer is checked against the current items before anything is
            // copied, so a duplicate aborts the whole range with the list unchanged.
            if(_data.IsUnique)
            {
                for(int i = 0; i < count; i++)
                {
                    CheckUnique(array[i]);
                    for(int j = 0; j < i; j++)
                    {
                        if(array[i] == array[j])
                        {
                            throw new NotSupportedException(Res.Get(Strings.BothUniqueCheck));
                        }
                    }
                }
            }
            var size = _data.Count;
            // One growth step covers the whole range. Example: with 16 slots, Count 15 and 4 new
            // items, doubling to 32 is enough.
            if(size + count > _data.Items.Length)
            {
                _data.EnsureCapacity(size + count);
            }
            Array.Copy(array, 0, _data.Items, _data.Count, count);
            // Count moves only after the copy has succeeded.
            _data.Count += count;
        }

        private void CheckUnique()
        {
            var items = _data.Items;
            // Index 0 has no earlier slot to clash with, so the loop stops at 1. An item whose
            // first occurrence lies before its own index is a duplicate.
            for(int i = _data.Count - 1; i > 0; i--)
            {
                if(IndexOf(items[i]) < i)
                {
                    throw new InvalidOperationException(Res.Get(Strings.NonUniqueList));
                }
            }
        }

        private void CheckUnique(IWriter value)
        {
            if(IndexOf(value) >= 0)
            {
                throw new NotSupportedException(Res.Get(Strings.BothUniqueCheck));
            }
        }

        /// <summary>
        /// The index parameter allows a writer to be reassigned to its own slot without being
        /// reported as a duplicate.
        /// </summary>
        private void CheckUnique(IWriter value, int index)
        {
            var existingIndex = IndexOf(value);
            if(existingIndex >= 0)
            {
                if(existingIndex != index)
                {
                    throw new NotSupportedException(Res.Get(Strings.BothUniqueCheck));
                }
            }
        }

        #endregion Utility Methods

        [ NotObfuscate ]
        [ Serializable ]
        private sealed class Data
        {
            #region Construction

            /// <summary>Initializes a new instance of the <see cref="List.Data"/> class that is empty</summary>
            public Data()
            {
            }

            #endregion Construction

            #region Data Members

            /// <summary>
            /// The starting size for the default constructor, for growth from an empty array, and
            /// for SetCapacity(0).
            /// </summary>
            [ NotObfuscate ]
            public const int DefaultCapacity = 16;
            [ NotObfuscate ]
            public IWriter[] Items;
            /// <summary>
            /// Only slots below Count are live; the slots from Count up to Items.Length are spare.
            /// </summary>
            [ NotObfuscate ]
            public int Count;
            [ NotObfuscate ]
            public bool IsUnique;

            #endregion Data Members

            #region Helper Methods

            #region EnsureArrayIsCompatible

            public void EnsureArrayIsCompatible(Array array, int arrayIndex)
            {
                if(array == null)
                {
                    throw new BaseArgumentNullException("array");
                }
                if(array.Rank > 1)
                {
                    throw new ArgumentException(Res.Get(Strings.MultiDimNotSupported), "array");
                }
                // An empty list copied at index 0 is allowed even into a zero-length array, which
                // the later index check would reject.
                if(arrayIndex == 0 && Count == 0)
                {
                    return;
                }
                if(arrayIndex < 0)
                {
                    throw new BaseArgumentOutOfRangeException("arrayIndex", arrayIndex, Res.Get(Strings.NonNegNumRequired));
                }
                if(arrayIndex >= array.Length)
                {
                    throw new ArgumentException(Res.Get(Strings.IndexMustBeLess), "arrayIndex");
                }
                // Example: a 10-slot target at index 7 has room for 3, so a Count of 4 is refused.
                if(Count > array.Length - arrayIndex)
                {
                    throw new ArgumentException(Res.Get(Strings.ArrayNotLargeEnough), "array");
                }
            }

            #endregion EnsureArrayIsCompatible

            #region EnsureCapacity

            public void EnsureCapacity(int min)
            {
                // Growth doubles the current length, starting at DefaultCapacity from an empty
                // array; min wins when doubling is not enough.
                int num = ((Items.Length == 0) ? DefaultCapacity : (Items.Length * 2));

                if(num < min)
                {
                    num = min;
                }
                SetCapacity(num);
            }

            #endregion EnsureCapacity

            #region SetCapacity

            public void SetCapacity(int capacity)
            {
                if(capacity == Items.Length)
                {
                    return;
                }

                if(capacity == 0)
                {
                    Items = new IWriter[DefaultCapacity];
                    return;
                }

                IWriter[] destinationArray = new IWriter[capacity];
                // Only the live items are copied; spare slots in the new array start as null.
                Array.Copy(Items, destinationArray, Count);
                Items = destinationArray;
            }

            #endregion SetCapacity

            #endregion Helper Methods
        }

        [ Serializable ]
        private sealed class Enumerator : IWriterEnumerator, IEnumerator
        {
            readonly Data _data;
            private int _count;
            private int _index;

            internal Enumerator(Data data)
            {
                _data = data;
                // This snapshot of Count is what MoveNext compares against to detect changes made
                // during enumeration.
                _count = data.Count;
                _index = -1;
            }

            public IWriter Current
            {
                get
                {
                    if(_index < 0 || _index >= _data.Count)
                    {
                        throw new InvalidOperationException(Res.Get(Strings.BadEnumOp));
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
                // A change in Count since creation or Reset makes enumeration throw. A plain
                // indexer assignment leaves Count unchanged and is not detected.
                if(_count != _data.Count)
                {
                    throw new InvalidOperationException(Res.Get(Strings.EnumAbandoned));
                }

                // Returns false once every snapshot item has been visited; the index stays past
                // the end afterwards.
                return (++_index < _count);
            }

            public void Reset()
            {
                // Reset takes a new snapshot, so enumeration can start again after the list has
                // changed.
                _count = _data.Count;
                _index = -1;
            }
        }

        /// <summary>
        /// Each mutator throws NotSupportedException, while reads go to the shared Data of the
        /// wrapped list.
        /// </summary>
        sealed private class FixedList : WriterList
        {
            #region Construction

            public FixedList(Data data) : base(data)
            {
            }

            #endregion Construction

            #region Public overridables

            public override int Capacity
            {
                get
                {
                    return base.Capacity;
                }
                set
                {
                    throw new NotSupportedException(Strings.StringsArray[526]);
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
                    throw new NotSupportedException(Strings.StringsArray[526]);
                }
            }

            public override IWriter this[int index]
            {
                get
                {
                    return base[index];
                }
                set
                {
                    throw new NotSupportedException(Strings.StringsArray[526]);
                }
            }

            #endregion Public overridables

            #region Public members

            public override int Add(IWriter value)
            {
                throw new NotSupportedException(Strings.StringsArray[526]);
            }

            public override void AddRange(WriterList collection)
            {
                throw new NotSupportedException(Strings.StringsArray[526]);
            }

            public override void AddRange(IWriter[] array)
            {
                throw new NotSupportedException(Strings.StringsArray[526]);
            }

            public override void Clear()
            {
                throw new NotSupportedException(Strings.StringsArray[526]);
            }

            public override object Clone()
            {
                // The clone copies the items into new storage and wraps that copy, so it stays
                // read-only but no longer follows the source.
                return new FixedList(((WriterList)base.Clone())._data);
            }

            public override void Insert(int index, IWriter value)
            {
                throw new NotSupportedException(Strings.StringsArray[526]);
            }

            public override void RemoveAt(int index)
            {
                throw new NotSupportedException(Strings.StringsArray[526]);
            }

            public override void RemoveRange(int index, int count)
            {
                throw new NotSupportedException(Strings.StringsArray[526]);
            }

            public override void Reverse()
            {
                throw new NotSupportedException(Strings.StringsArray[526]);
            }

            public override void Reverse(int index, int count)
            {
                throw new NotSupportedException(Strings.StringsArray[526]);
            }

            public override void Sort()
            {
                throw new NotSupportedException(Strings.StringsArray[526]);
            }

            public override void Sort(IComparer comparer)
            {
                throw new NotSupportedException(Strings.StringsArray[526]);
            }

            public override void Sort(int index, int count, IComparer comparer)
            {
                throw new NotSupportedException(Strings.StringsArray[526]);
            }

            public override void TrimToSize()
            {
                throw new NotSupportedException(Strings.StringsArray[526]);
            }

            #endregion Public members
        }
    }
}
