using System;
using System.Collections;

namespace Brivelin.CyCore.Collections {
#pragma warning disable 1591

    /// <summary>
    /// Represents an ordered collection of type/string pairs
    /// </summary>
    [Serializable()]
    public class TypeStringDictionary : ITypeStringList, ITypeStringCollection, IList, ICollection, IEnumerable, ICloneable {
        /// <summary>
        /// All state lives in this holder, so the read-only wrapper, key and value views and
        /// enumerators see the same entries.
        /// </summary>
        readonly FT _data;

        /// <summary>
        /// Lets the read-only wrapper share an existing holder instead of allocating arrays.
        /// </summary>
        private TypeStringDictionary(FT data) {
            _data = data;
        }

        public TypeStringDictionary() {
            _data = new FT();
            _data.keys = new Type[FT.DEFAULT_CAPACITY];
            _data.items = new string[FT.DEFAULT_CAPACITY];
        }

        /// <summary>
        /// A capacity of zero gives empty arrays here; the first Add then grows them to
        /// DEFAULT_CAPACITY.
        /// </summary>
        public TypeStringDictionary(int capacity) {
            if (capacity < 0)
                throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_NeedNonNegNum),
                    capacity, SR.GetString(SR.ArgumentOutOfRange_Generic));
            _data = new FT();
            _data.keys = new Type[capacity];
            _data.items = new string[capacity];
        }

        /// <summary>
        /// Sized to the source count so that AddRange fills the arrays without growing them.
        /// </summary>
        public TypeStringDictionary(TypeStringDictionary collection) {
            if (collection == null)
                throw new ArgumentNullException(SR.GetString(SR.ArgumentNull_Collection));
            _data = new FT();
            _data.keys = new Type[collection.Count];
            _data.items = new string[collection.Count];
            AddRange(collection);
        }

        public TypeStringDictionary(TypeStringPair[] array) {
            if (array == null)
                throw new ArgumentNullException(SR.GetString(SR.ArgumentNull_Array));
            _data = new FT();
            _data.keys = new Type[array.Length];
            _data.items = new string[array.Length];
            AddRange(array);
        }

        #region ITypeStringCollection members

        #region Non-Generic Members

        /// <summary>
        /// Gets or sets the number of elements that the <see cref="TypeStringDictionary"/>
        /// can contain.
        /// </summary>
        /// <value>
        /// The number of elements that the <see cref="TypeStringDictionary"/>
        /// can contain.
        /// </value>
        public virtual int Capacity {
            get {
                return _data.keys.Length;
            }
            set {
                // Shrinking below the live count would drop entries, so that is refused; setting
                // zero on an empty list gives DEFAULT_CAPACITY slots, not zero.
                if (value < _data.size)
                    throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_SmallCapacity),
                        value, SR.GetString(SR.ArgumentOutOfRange_Generic));
                _data.setCapacity(value);
            }
        }

        /// <summary>
        /// Gets the number of elements contained in the <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <value>
        /// The number of elements contained in the <see cref="TypeStringDictionary"/>.
        /// </value>
        public int Count {
            get { return _data.size; }
        }

        /// <summary>
        /// Gets a value indicating whether the <see cref="TypeStringDictionary"/> has a fixed size.
        /// </summary>
        /// <value>
        /// <c>true</c> if the <see cref="TypeStringDictionary"/> has a fixed
        /// size; otherwise, <c>false</c>.
        /// </value>
        public virtual bool IsFixedSize { get { return false; } }

        /// <summary>
        /// Gets a value indicating whether the <see cref="TypeStringDictionary"/> is
        /// read-only.
        /// </summary>
        /// <value>
        /// <c>true</c> if the <see cref="TypeStringDictionary"/> is read-only;
        /// otherwise, <c>false</c>.
        /// </value>
        public virtual bool IsReadOnly { get { return false; } }

        /// <summary>
        /// Gets a value indicating whether access to the <see cref="TypeStringDictionary"/>
        /// is synchronized (thread-safe).
        /// </summary>
        /// <value>
        /// <c>true</c> if access to the <see cref="TypeStringDictionary"/> is
        /// synchronized (thread-safe); otherwise, <c>false</c>.
        /// </value>
        public bool IsSynchronized { get { return false; } }

        /// <summary>
        /// Adds an entry to the <see cref="TypeStringDictionary"/> and returns
        /// the index at which the entry has been added.
        /// </summary>
        /// <param name="entry">
        /// The <see cref="TypeStringPair"/> to add to the
        /// <see cref="TypeStringDictionary"/>.
        /// </param>
        /// <returns>
        /// The index at which the <paramref name="entry"/> has been added.
        /// </returns>
        public virtual int Add(TypeStringPair entry) {
            // Appends without any duplicate-key check, so the same type can appear more than once;
            // key lookups only ever find the first.
            int index = _data.size;
            if (index == _data.keys.Length)
                _data.EnsureCapacity(index + 1);
            // The pair's key is not checked for null here, unlike Add(Type, string); a null key
            // stored this way makes later IndexOf and equality scans call Equals on null.
            _data.keys[index] = entry.Key;
            _data.items[index] = entry.Value;
            _data.size++;
            return index;
        }

        /// <summary>
        /// Adds a key and its value to the <see cref="TypeStringDictionary"/> and returns
        /// the index at which the entry has been added.
        /// </summary>
        /// <param name="key">
        /// The key to add to the <see cref="TypeStringDictionary"/>.
        /// </param>
        /// <param name="value">
        /// The value to add to the <see cref="TypeStringDictionary"/>.
        /// </param>
        /// <returns>
        /// The index at which the entry has been added.
        /// </returns>        
        public int Add(Type key, string value) {
            // Null keys are refused because the key scans call Equals on the stored or given key.
            if (key==null)
                throw new ArgumentNullException(SR.GetString(SR.ArgumentNull_Key));
            return Add(new TypeStringPair(key, value));
        }
        /// <summary>
        /// A value that is not a TypeStringPair fails the cast with InvalidCastException.
        /// </summary>
        int IList.Add(object value) {
            return Add((TypeStringPair)value);
        }

        /// <summary>
        /// Adds the elements of a <see cref="TypeStringDictionary"/> to the end of
        /// the <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <param name="collection">
        /// The <see cref="TypeStringDictionary"/> whose elements should be added
        /// to the end of the <see cref="TypeStringDictionary"/>.
        /// </param>
        public virtual void AddRange(TypeStringDictionary collection) {
            if (collection == null)
                throw new ArgumentNullException(SR.GetString(SR.ArgumentNull_Collection));
            // Reads the source count before growing, so adding a list to itself copies its
            // original entries exactly once.
            int count = collection._data.size;
            if (count == 0)
                return;
            int index = _data.size;
            if (index + count > _data.keys.Length)
                _data.EnsureCapacity(index + count);
            // Copies array references only; the Type and string objects are shared with the
            // source.
            Array.Copy(collection._data.keys, 0, _data.keys, index, count);
            Array.Copy(collection._data.items, 0, _data.items, index, count);
            _data.size += count;
        }

        /// <summary>
        /// Adds the elements of a <see cref="TypeStringPair"/> array to the end of
        /// the <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <param name="array">
        /// The <see cref="TypeStringPair"/> array whose elements should be added
        /// to the end of the <see cref="TypeStringDictionary"/>.
        /// </param>
        public virtual void AddRange(TypeStringPair[] array) {
            if (array == null)
                throw new ArgumentNullException(SR.GetString(SR.ArgumentNull_Array));
            int count = array.Length;
            if (count == 0)
                return;
            int index = _data.size;
            if (index + count > _data.keys.Length)
                _data.EnsureCapacity(index + count);
            // Local copies of the arrays are taken after EnsureCapacity, which may have replaced
            // them.
            var keys = _data.keys;
            var items = _data.items;
            for (int i = 0; i < count; i++) {
                keys[index + i] = array[i].Key;
                items[index + i] = array[i].Value;
            }
            _data.size += count;
        }

        /// <summary>
        /// Gets a <see cref="TypeStringPair"/> at the specified index of the
        /// <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <param name="index">
        /// The zero-based index of the <see cref="TypeStringPair"/> given.
        /// </param>
        /// <value>
        /// The <see cref="TypeStringPair"/> with the specified
        /// <paramref name="index"/> of the <see cref="TypeStringDictionary"/>.
        /// </value>
        public virtual TypeStringPair this[int index] {
            get {
                if (index < 0)
                    throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_NeedNonNegNum),
                        index, SR.GetString(SR.ArgumentOutOfRange_Generic));
                if (index >= _data.size)
                    throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_Index),
                        index, SR.GetString(SR.ArgumentOutOfRange_Generic));
                // Returns a new pair built from the two arrays, so changing the returned pair does
                // not change the list; use the setter to write back.
                return new TypeStringPair(_data.keys[index], _data.items[index]);
            }
            set {
                if (index < 0)
                    throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_NeedNonNegNum),
                        index, SR.GetString(SR.ArgumentOutOfRange_Generic));
                if (index >= _data.size)
                    throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_Index),
                        index, SR.GetString(SR.ArgumentOutOfRange_Generic));

                _data.keys[index] = value.Key;
                _data.items[index] = value.Value;
            }
        }

        object IList.this[int index] {
            // Boxes as a DictionaryEntry, which relies on a conversion between TypeStringPair and
            // DictionaryEntry; assigning any other object type fails the cast.
            get { return (DictionaryEntry)this[index]; }
            set { this[index] = (TypeStringPair)(DictionaryEntry)value; }
        }

        /// <summary>
        /// Gets the keys in the <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <value>
        /// The keys in the <see cref="TypeStringDictionary"/>.
        /// </value>
        public ITypeCollection Keys {
            get {
                return GetKeyList();
            }
        }

        /// <summary>
        /// Gets an object that can be used to synchronize access to the
        /// <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <value>
        /// An object that can be used to synchronize access to the
        /// <see cref="TypeStringDictionary"/>.
        /// </value>
        public object SyncRoot {
            // The shared data holder is the lock object, so locking on the list, its views or the
            // wrapper guards the same state.
            get { return _data; }
        }

        /// <summary>
        /// Gets the values in the <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <value>
        /// The values in the <see cref="TypeStringDictionary"/>.
        /// </value>
        public IStringCollection Values {
            get {
                return GetValueList();
            }
        }

        /// <summary>
        /// Removes all elements from the <see cref="TypeStringDictionary"/>.
        /// </summary>
        public virtual void Clear() {
            // Only the live slots need clearing, since slots past size are already null.
            if (_data.size == 0)
                return;
            Array.Clear(_data.keys, 0, _data.size);
            Array.Clear(_data.items, 0, _data.size);
            _data.size = 0;
        }

        /// <summary>
        /// Creates a shallow copy of the <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <returns>
        /// A shallow copy of the <see cref="TypeStringDictionary"/>.
        /// </returns>
        public virtual object Clone() {
            // The clone gets capacity equal to the count, not the source capacity; an empty source
            // gives an empty array that grows to DEFAULT_CAPACITY on first Add.
            TypeStringDictionary clone = new TypeStringDictionary(_data.size);
            Array.Copy(_data.keys, clone._data.keys, _data.size);
            Array.Copy(_data.items, clone._data.items, _data.size);
            clone._data.size = _data.size;
            return clone;
        }

        /// <summary>
        /// Determines whether the <see cref="TypeStringDictionary"/> contains a
        /// specific element.
        /// </summary>
        /// <param name="entry">
        /// The <see cref="TypeStringPair"/> to locate in the
        /// <see cref="TypeStringDictionary"/>.
        /// </param>
        /// <returns>
        /// <c>true</c> if the <see cref="TypeStringDictionary"/> contains
        /// the specified object; otherwise, <c>false</c>.
        /// </returns>
        public bool Contains(TypeStringPair entry) {
            return IndexOf(entry) >= 0;
        }
        bool IList.Contains(object value) {
            return Contains((TypeStringPair)value);
        }

        /// <summary>
        /// Determines whether the <see cref="TypeStringDictionary"/> contains a
        /// specific key.
        /// </summary>
        /// <param name="key">
        /// The key to locate in the <see cref="TypeStringDictionary"/>.
        /// </param>
        /// <returns>
        /// <c>true</c> if the <see cref="TypeStringDictionary"/> contains a
        /// specific key; otherwise, <c>false</c>.
        /// </returns>
        public bool ContainsKey(Type key) {
            if (key == null)
                throw new ArgumentNullException(SR.GetString(SR.ArgumentNull_Key));
            return _data.indexOfKey(key) >= 0;
        }

        /// <summary>
        /// Determines whether the <see cref="TypeStringDictionary"/> contains a
        /// specific value.
        /// </summary>
        /// <param name="value">
        /// The value to locate in the <see cref="TypeStringDictionary"/>
        /// </param>
        /// <returns>
        /// <c>true</c> if the <see cref="TypeStringDictionary"/> contains a
        /// specific value; otherwise, <c>false</c>.
        /// </returns>
        public bool ContainsValue(string value) {
            return _data.indexOfValue(value) >= 0;
        }

        /// <summary>
        /// Copies the entire <see cref="TypeStringDictionary"/> to a one-dimensional
        /// <see cref="TypeStringPair"/> array, starting at the specified index of the
        /// target array.
        /// </summary>
        /// <param name="array">
        /// The one-dimensional <see cref="TypeStringPair"/> array to copy to.
        /// </param>
        /// <param name="arrayIndex">
        /// The index of the given <paramref name="array"/> at which copying begins.
        /// </param>
        public void CopyTo(TypeStringPair[] array, int arrayIndex) {
            ((System.Collections.ICollection)this).CopyTo(array, arrayIndex);
        }
        /// <summary>
        /// Runs the shared checks before writing, so a bad destination throws before any element is
        /// written.
        /// </summary>
        void ICollection.CopyTo(Array array, int arrayIndex) {
            _data.copyTo(array, arrayIndex);
            int count = _data.size;
            var keys = _data.keys;
            var items = _data.items;
            for (int i = 0; i < count; i++)
                array.SetValue(new TypeStringPair(keys[i], items[i]), arrayIndex + i);
        }

        /// <summary>
        /// Determines whether two <see cref="TypeStringDictionary"/>
        /// instances are equal.
        /// </summary>
        /// <param name="collection">
        /// The <see cref="TypeStringDictionary"/> to compare with the current
        /// <see cref="TypeStringDictionary"/>.
        /// </param>
        /// <returns>
        /// <c>true</c> if the specified <see cref="TypeStringDictionary"/>
        /// is equal to the current <see cref="TypeStringDictionary"/>;
        /// otherwise, <c>false</c>.
        /// </returns>
        public bool Equals(TypeStringDictionary collection) {
            if (collection == null)
                return false;
            return _data.equalsTo(collection._data);
        }

        /// <summary>
        /// Gets the value at the specified index of the
        /// <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <param name="index">
        /// The zero-based index of the value to get.
        /// </param>
        /// <returns>
        /// The value at the specified index of the <see cref="TypeStringDictionary"/>.
        /// </returns>
        public string GetByIndex(int index) {
            if (index < 0)
                throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_NeedNonNegNum),
                    index, SR.GetString(SR.ArgumentOutOfRange_Generic));
            if (index >= _data.size)
                throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_Index),
                    index, SR.GetString(SR.ArgumentOutOfRange_Generic));
            return _data.items[index];
        }

        /// <summary>
        /// Returns null both when the key is absent and when its value is null; use ContainsKey to
        /// tell these apart.
        /// </summary>
        public string GetByKey(Type key) {
            if (key == null)
                throw new ArgumentNullException(SR.GetString(SR.ArgumentNull_Key));
            int i = _data.indexOfKey(key);
            if (i >= 0) return _data.items[i];
            return null;
        }

        public ITypeStringEnumerator GetEnumerator() {
            return new Enumerator(_data);
        }
        IEnumerator IEnumerable.GetEnumerator() {
            return (IEnumerator) GetEnumerator();
        }

        public Type GetKey(int index) {
            if (index < 0)
                throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_NeedNonNegNum),
                    index, SR.GetString(SR.ArgumentOutOfRange_Generic));
            if (index >= _data.size)
                throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_Index),
                    index, SR.GetString(SR.ArgumentOutOfRange_Generic));
            return _data.keys[index];
        }

        /// <summary>
        /// Created once and cached in the shared holder, so the list and its read-only wrapper
        /// return the same live view.
        /// </summary>
        public ITypeList GetKeyList() {
            if (_data.keyList == null)
                _data.keyList = new KeyList(_data);
            return _data.keyList;
        }

        public IStringList GetValueList() {
            if (_data.valueList == null)
                _data.valueList = new ValueList(_data);
            return _data.valueList;
        }

        /// <summary>
        /// Gets the index of a specific entry in the
        /// <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <param name="entry">
        /// The <see cref="TypeStringPair"/> whose index is searched in the
        /// <see cref="TypeStringDictionary"/>.
        /// </param>
        /// <returns>
        /// The index of the specified entry in the
        /// <see cref="TypeStringDictionary"/>, or -1 if it is not found.
        /// </returns>
        public int IndexOf(TypeStringPair entry) {
            // Matches the key and the value together, so a pair with the right key but a different
            // value is not found. Calls Equals on stored keys, which must not be null.
            int count = _data.size;
            var keys = _data.keys;
            var items = _data.items;
            for (int i = 0; i < count; i++) {
                if (keys[i].Equals(entry.Key)) {
                    // A null value matches only a null value, since Equals cannot be called on
                    // null.
                    if (items[i]==null) {
                        if (entry.Value == null)
                            return i;
                    } else if (items[i].Equals(entry.Value))
                        return i;
                }
            }
            return -1;
        }
        int IList.IndexOf(object value) {
            return IndexOf((TypeStringPair)value);
        }

        /// <summary>
        /// Gets the index of a specific key in the <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <param name="key">
        /// The key in the <see cref="TypeStringDictionary"/>
        /// </param>
        /// <returns>
        /// The index of a specific key in the <see cref="TypeStringDictionary"/>.
        /// </returns>
        public int IndexOfKey(Type key) {
            if (key == null)
                throw new ArgumentNullException(SR.GetString(SR.ArgumentNull_Key));
            return _data.indexOfKey(key);
        }

        /// <summary>
        /// Gets the index of a specific value in the <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <param name="value">
        /// The value in the <see cref="TypeStringDictionary"/>
        /// </param>
        /// <returns>
        /// The index of a specific value in the <see cref="TypeStringDictionary"/>.
        /// </returns>
        public int IndexOfValue(string value) {
            return _data.indexOfValue(value);
        }

        /// <summary>
        /// Inserts a <see cref="TypeStringPair"/> element into the
        /// <see cref="TypeStringDictionary"/> at the specified index.
        /// </summary>
        /// <param name="index">
        /// The zero-based index at which <paramref name="entry"/> should be inserted.
        /// </param>
        /// <param name="entry">
        /// The <see cref="TypeStringPair"/> to insert.
        /// </param>
        public virtual void Insert(int index, TypeStringPair entry) {
            int count = _data.size;
            if (index < 0)
                throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_NeedNonNegNum),
                    index, SR.GetString(SR.ArgumentOutOfRange_Generic));
            // An index equal to the count is allowed and appends at the end.
            if (index > count)
                throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_ArrayListInsert),
                    index, SR.GetString(SR.ArgumentOutOfRange_Generic));
            // Grows before the arrays are taken into locals, because growing replaces them.
            if (count == _data.keys.Length)
                _data.EnsureCapacity(count + 1);
            var keys = _data.keys;
            var items = _data.items;
            if (index < count) {
                // Shifts the tail one slot right; Array.Copy handles overlapping ranges within the
                // same array.
                Array.Copy(keys, index, keys, index + 1, count - index);
                Array.Copy(items, index, items, index + 1, count - index);
            }
            keys[index] = entry.Key;
            items[index] = entry.Value;
            _data.size++;
        }
        void IList.Insert(int index, object value) {
            Insert(index, (TypeStringPair)value);
        }

        /// <summary>
        /// Returns a read-only <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <param name="collection">
        /// The <see cref="TypeStringDictionary"/> in which to make read-only.
        /// </param>
        /// <returns>
        /// Returns a read-only <see cref="TypeStringDictionary"/> wrapper.
        /// </returns>
        public static TypeStringDictionary ReadOnly(TypeStringDictionary collection) {
            if (collection == null)
                throw new ArgumentNullException(SR.GetString(SR.ArgumentNull_Collection));
            // Wraps the same holder instead of copying, so the result tracks later changes made
            // through collection.
            return new ReadOnlyTypeStringDictionary(collection._data);
        }

        /// <summary>
        /// Removes the first occurrence of a specific object from
        /// the <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <param name="entry">
        /// The <see cref="TypeStringPair"/> to remove from
        /// the <see cref="TypeStringDictionary"/>.
        /// </param>
        public void Remove(TypeStringPair entry) {
            // Removes only the first matching pair; later duplicates remain.
            int index = IndexOf(entry);
            if (index >= 0)
                RemoveAt(index);
        }
        void IList.Remove(object value) {
            Remove((TypeStringPair)value);
        }

        /// <summary>
        /// Removes the element at the specified index from
        /// the <see cref="TypeStringDictionary"/>.
        /// </summary>
        /// <param name="index">
        /// The zero-based index of the element to remove.
        /// </param>
        public virtual void RemoveAt(int index) {
            if (index < 0)
                throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_NeedNonNegNum),
                    index, SR.GetString(SR.ArgumentOutOfRange_Generic));
            if (index >= _data.size)
                throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_Index),
                    index, SR.GetString(SR.ArgumentOutOfRange_Generic));
            // Size is decremented first so that it then indexes the last live slot, which the
            // shift leaves stale and which is cleared below.
            int size = --_data.size;
            var keys = _data.keys;
            var items = _data.items;
            if (index < size) {
                Array.Copy(keys, index + 1, keys, index, size - index);
                Array.Copy(items, index + 1, items, index, size - index);
            }
            keys[size] = null;
            items[size] = null;
        }

        public virtual void SetByIndex(int index, string value) {
            if (index < 0)
                throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_NeedNonNegNum),
                    index, SR.GetString(SR.ArgumentOutOfRange_Generic));
            if (index >= _data.size)
                throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_Index),
                    index, SR.GetString(SR.ArgumentOutOfRange_Generic));
            _data.items[index] = value;
        }

        /// <summary>
        /// Updates the first matching key in place and returns its index; otherwise appends, so the
        /// returned index is either existing or new.
        /// </summary>
        public virtual int SetByKey(Type key, string value) {
            if (key == null)
                throw new ArgumentNullException(SR.GetString(SR.ArgumentNull_Key));
            int i = _data.indexOfKey(key);
            if (i >= 0) {
                _data.items[i] = value;
                return i;
            }
            // Goes through Add, which is virtual, so the read-only wrapper still throws here even
            // on the append path.
            return Add(key, value);
        }
    
        public TypeStringPair[] ToArray() {
            int count = _data.size;
            TypeStringPair[] array = new TypeStringPair[count];
            var keys = _data.keys;
            var items = _data.items;
            for (int i = 0; i < count; i++)
                array[i]= new TypeStringPair(keys[i],items[i]);
            return array;
        }

        /// <summary>
        /// Sets the capacity to the actual number of elements in the
        /// <see cref="TypeStringDictionary"/>.
        /// </summary>
        public virtual void TrimToSize() {
            // On an empty list this allocates DEFAULT_CAPACITY slots rather than trimming to zero.
            _data.setCapacity(_data.size);
        }
        #endregion

        #endregion

        #region Wrapper classes

        /// <summary>
        /// Read-only wrapper that shares the wrapped list's data rather than copying it, so later
        /// changes made through the original list show through the wrapper. Every mutating member
        /// that is virtual in the base is overridden to throw NotSupportedException.
        /// </summary>
        private sealed class ReadOnlyTypeStringDictionary : TypeStringDictionary {

            public ReadOnlyTypeStringDictionary(FT data) : base(data) { }

            #region TypeStringCollection members

            public override int Capacity {
                get { return base.Capacity; }
                set { throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly)); }
            }
            public override bool IsFixedSize { get { return true; } }
            public override bool IsReadOnly { get { return true; } }

            public override TypeStringPair this[int index] {
                get { return base[index]; }
                set { throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly)); }
            }
            public override int Add(TypeStringPair entry) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            public override void AddRange(TypeStringDictionary collection) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            public override void AddRange(TypeStringPair[] array) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            public override void Clear() {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            /// <summary>
            /// Clones the shared data into a new independent copy and wraps that copy again, so a
            /// clone of a read-only list stays read-only.
            /// </summary>
            public override object Clone() {
                return new ReadOnlyTypeStringDictionary(((TypeStringDictionary)base.Clone())._data);
            }
            public override void Insert(int index, TypeStringPair entry) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            public override void RemoveAt(int index) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            public override void SetByIndex(int index, string value) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            public override int SetByKey(Type key, string value) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            public override void TrimToSize() {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }

            #endregion
        }

        /// <summary>
        /// Live read-only view of the keys over the shared holder; it reflects every later change
        /// to the list.
        /// </summary>
        [Serializable()]
        private sealed class KeyList : ITypeList, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable {
            readonly FT _data;
            internal KeyList(FT data) {
                _data = data;
            }

            #region ICollection members

            /// <summary>
            /// Gets the number of elements contained in the <see cref="TypeStringDictionary"/>.
            /// </summary>
            /// <value>
            /// The number of elements contained in the <see cref="TypeStringDictionary"/>.
            /// </value>
            public int Count {
                get { return _data.size; }
            }

            /// <summary>
            /// Gets a value indicating whether the key list is read-only.
            /// </summary>
            /// <value>
            /// Always <c>true</c>.
            /// </value>
            public bool IsReadOnly { get { return true; } }

            /// <summary>
            /// Gets a value indicating whether the key list has a fixed size.
            /// </summary>
            /// <value>
            /// Always <c>true</c>.
            /// </value>
            public bool IsFixedSize { get { return true; } }

            /// <summary>
            /// Gets a value indicating whether access to the <see cref="TypeStringDictionary"/>
            /// is synchronized (thread-safe).
            /// </summary>
            /// <value>
            /// <c>true</c> if access to the <see cref="TypeStringDictionary"/> is
            /// synchronized (thread-safe); otherwise, <c>false</c>.
            /// </value>
            public bool IsSynchronized { get { return false; } }

            /// <summary>
            /// Gets a <see cref="Type"/> at the specified index of the
            /// <see cref="TypeStringDictionary"/>.
            /// </summary>
            /// <param name="index">
            /// The zero-based index of the <see cref="TypeStringPair"/> given.
            /// </param>
            /// <value>
            /// The <see cref="Type"/> with the specified
            /// <paramref name="index"/> of the <see cref="TypeStringDictionary"/>.
            /// </value>
            public Type this[int index] {
                get {
                    if (index < 0)
                        throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_NeedNonNegNum),
                            index, SR.GetString(SR.ArgumentOutOfRange_Generic));
                    if (index >= _data.size)
                        throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_Index),
                            index, SR.GetString(SR.ArgumentOutOfRange_Generic));
                    return _data.keys[index];
                }
                set { throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly)); }
            }

            object System.Collections.IList.this[int index] {
                get { return this[index]; }
                set { throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly)); }
            }

            /// <summary>
            /// Gets an object that can be used to synchronize access to the
            /// <see cref="TypeStringDictionary"/>.
            /// </summary>
            /// <value>
            /// An object that can be used to synchronize access to the
            /// <see cref="TypeStringDictionary"/>.
            /// </value>
            public object SyncRoot {
                get { return _data; }
            }

            /// <summary>
            /// Not supported, the key list is read-only.
            /// </summary>
            public int Add(Type key) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            int System.Collections.IList.Add(object value) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            /// <summary>
            /// Not supported, the key list is read-only.
            /// </summary>
            public void Clear() {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            /// <summary>
            /// Determines whether the <see cref="TypeStringDictionary"/> contains a
            /// specific key.
            /// </summary>
            /// <param name="key">
            /// The key to locate in the <see cref="TypeStringDictionary"/>.
            /// </param>
            /// <returns>
            /// <c>true</c> if the <see cref="TypeStringDictionary"/> contains a
            /// specific key; otherwise, <c>false</c>.
            /// </returns>
            public bool Contains(Type key) {
                // Unlike the list's ContainsKey, this does not check for null, and the scan calls
                // Equals on the key.
                return _data.indexOfKey(key) >= 0;
            }
            bool System.Collections.IList.Contains(object value) {
                return Contains((Type)value);
            }

            /// <summary>
            /// Copies all keys of the <see cref="TypeStringDictionary"/> to a one-dimensional
            /// <see cref="Type"/> array, starting at the specified index of the
            /// target array.
            /// </summary>
            /// <param name="array">
            /// The one-dimensional <see cref="Type"/> array to copy to.
            /// </param>
            /// <param name="arrayIndex">
            /// The index of the given <paramref name="array"/> at which copying begins.
            /// </param>
            public void CopyTo(Type[] array, int arrayIndex) {
                ((ICollection)this).CopyTo(array, arrayIndex);
            }
            void ICollection.CopyTo(Array array, int arrayIndex) {
                _data.copyTo(array, arrayIndex);
                // Array.Copy performs type checks, so an array of an incompatible element type
                // throws here after the range checks pass.
                Array.Copy(_data.keys, 0, array, arrayIndex, _data.size);
            }

            /// <summary>
            /// Returns an enumerator that can iterate through the keys.
            /// </summary>
            public ITypeEnumerator GetEnumerator() {
                return new KeyEnumerator(_data);
            }
            IEnumerator IEnumerable.GetEnumerator() {
                return (IEnumerator) GetEnumerator();
            }

            public int IndexOf(Type key) {
                return _data.indexOfKey(key);
            }
            int System.Collections.IList.IndexOf(object value) {
                return IndexOf((Type)value);
            }
            public void Insert(int index, Type key) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            void IList.Insert(int index, object value) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }

            public void Remove(Type key) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            void IList.Remove(object value) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }

            public void RemoveAt(int index) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }

            #endregion
        }

        /// <summary>
        /// Live read-only view of the values over the shared holder; null values are allowed and
        /// searched like any other.
        /// </summary>
        [Serializable()]
        private sealed class ValueList : IStringList, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable {
            readonly FT _data;
            internal ValueList(FT data) {
                _data = data;
            }

            #region ICollection members

            /// <summary>
            /// Gets the number of elements contained in the <see cref="TypeStringDictionary"/>.
            /// </summary>
            /// <value>
            /// The number of elements contained in the <see cref="TypeStringDictionary"/>.
            /// </value>
            public int Count {
                get { return _data.size; }
            }

            /// <summary>
            /// Gets a value indicating whether the value list is read-only.
            /// </summary>
            /// <value>
            /// Always <c>true</c>.
            /// </value>
            public bool IsReadOnly { get { return true; } }

            /// <summary>
            /// Gets a value indicating whether the value list has a fixed size.
            /// </summary>
            /// <value>
            /// Always <c>true</c>.
            /// </value>
            public bool IsFixedSize { get { return true; } }

            /// <summary>
            /// Gets a value indicating whether access to the <see cref="TypeStringDictionary"/>
            /// is synchronized (thread-safe).
            /// </summary>
            /// <value>
            /// <c>true</c> if access to the <see cref="TypeStringDictionary"/> is
            /// synchronized (thread-safe); otherwise, <c>false</c>.
            /// </value>
            public bool IsSynchronized { get { return false; } }

            /// <summary>
            /// Gets a <see cref="String"/> at the specified index of the
            /// <see cref="TypeStringDictionary"/>.
            /// </summary>
            /// <param name="index">
            /// The zero-based index of the <see cref="TypeStringPair"/> given.
            /// </param>
            /// <value>
            /// The <see cref="String"/> with the specified
            /// <paramref name="index"/> of the <see cref="TypeStringDictionary"/>.
            /// </value>
            public string this[int index] {
                get {
                    if (index < 0)
                        throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_NeedNonNegNum),
                            index, SR.GetString(SR.ArgumentOutOfRange_Generic));
                    if (index >= _data.size)
                        throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_Index),
                            index, SR.GetString(SR.ArgumentOutOfRange_Generic));
                    return _data.items[index];
                }
                set { throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly)); }
            }

            object System.Collections.IList.this[int index] {
                get { return this[index]; }
                set { throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly)); }
            }

            /// <summary>
            /// Gets an object that can be used to synchronize access to the
            /// <see cref="TypeStringDictionary"/>.
            /// </summary>
            /// <value>
            /// An object that can be used to synchronize access to the
            /// <see cref="TypeStringDictionary"/>.
            /// </value>
            public object SyncRoot {
                get { return _data; }
            }

            /// <summary>
            /// Not supported, the value list is read-only.
            /// </summary>
            public int Add(string value) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            int System.Collections.IList.Add(object value) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            /// <summary>
            /// Not supported, the value list is read-only.
            /// </summary>
            public void Clear() {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            /// <summary>
            /// Determines whether the <see cref="TypeStringDictionary"/> contains a
            /// specific value.
            /// </summary>
            /// <param name="value">
            /// The value to locate in the <see cref="TypeStringDictionary"/>.
            /// </param>
            /// <returns>
            /// <c>true</c> if the <see cref="TypeStringDictionary"/> contains a
            /// specific value; otherwise, <c>false</c>.
            /// </returns>
            public bool Contains(string value) {
                return _data.indexOfValue(value) >= 0;
            }
            bool System.Collections.IList.Contains(object value) {
                return Contains((string)value);
            }

            /// <summary>
            /// Copies all values of the <see cref="TypeStringDictionary"/> to a one-dimensional
            /// <see cref="String"/> array, starting at the specified index of the
            /// target array.
            /// </summary>
            /// <param name="array">
            /// The one-dimensional <see cref="String"/> array to copy to.
            /// </param>
            /// <param name="arrayIndex">
            /// The index of the given <paramref name="array"/> at which copying begins.
            /// </param>
            public void CopyTo(string[] array, int arrayIndex) {
                ((ICollection)this).CopyTo(array, arrayIndex);
            }
            void ICollection.CopyTo(Array array, int arrayIndex) {
                _data.copyTo(array, arrayIndex);
                // Copies the live slots only, straight from the backing array.
                Array.Copy(_data.items, 0, array, arrayIndex, _data.size);
            }

            /// <summary>
            /// Returns an enumerator that can iterate through the values.
            /// </summary>
            public IStringEnumerator GetEnumerator() {
                return new ValueEnumerator(_data);
            }
            IEnumerator IEnumerable.GetEnumerator() {
                return (IEnumerator) GetEnumerator();
            }

            public int IndexOf(string value) {
                return _data.indexOfValue(value);
            }
            int System.Collections.IList.IndexOf(object value) {
                return IndexOf((string)value);
            }
            public void Insert(int index, string value) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            void IList.Insert(int index, object value) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }

            public void Remove(string value) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }
            void IList.Remove(object value) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }

            public void RemoveAt(int index) {
                throw new NotSupportedException(SR.GetString(SR.NotSupported_ReadOnly));
            }

            #endregion
        }

        #endregion

        #region Enumerator classes

        /// <summary>
        /// Walks the shared data by position. It detects changes only through the count taken at
        /// creation or Reset, so an edit that keeps the count the same, such as setting a value by
        /// index, goes unnoticed and is seen by later reads.
        /// </summary>
        [Serializable()]
        private sealed class Enumerator : ITypeStringEnumerator, System.Collections.IEnumerator, System.Collections.IDictionaryEnumerator {
            readonly FT _data;
            int _count;
            int _index;

            internal Enumerator(FT data) {
                _data = data;
                _count = data.size;
                _index = -1;
            }

            /// <summary>
            /// Gets both the key and the value of the current dictionary entry.
            /// </summary>
            /// <value>
            /// Both the key and the value of the current dictionary entry.
            /// </value>
            /// <exception cref="InvalidOperationException">
            /// The enumerator is positioned before the first entry of the
            /// <see cref="TypeStringDictionary"/> or after the last entry.
            /// </exception>
            public TypeStringPair Current { get { return Entry; } }

            /// <summary>
            /// Gets both a key and the value of the current dictionary entry.
            /// </summary>
            /// <value>
            /// Both a key and the value of the current dictionary entry.
            /// </value>
            /// <exception cref="InvalidOperationException">
            /// The enumerator is positioned before the first entry of the
            /// <see cref="TypeStringDictionary"/> or after the last entry.
            /// </exception>
            object IEnumerator.Current { get { return (DictionaryEntry)Entry; } }

            /// <summary>
            /// Gets both a key and a value of the current dictionary entry.
            /// </summary>
            /// <value>
            /// Both the key and the value of the current dictionary entry.
            /// </value>
            /// <exception cref="InvalidOperationException">
            /// The enumerator is positioned before the first entry of the
            /// <see cref="TypeStringDictionary"/> or after the last entry.
            /// </exception>
            public TypeStringPair Entry {
                get {
                    // Checks against the live size rather than the snapshot, so after a removal a
                    // read throws before MoveNext reports the change.
                    if (_index < 0 || _index >= _data.size)
                        throw new InvalidOperationException(SR.GetString(SR.InvalidOperation_EnumOpCantHappen));
                    return new TypeStringPair(_data.keys[_index], _data.items[_index]);
                }
            }


            /// <summary>
            /// Gets both a key and a value of the current dictionary entry.
            /// </summary>
            /// <value>
            /// Both the key and the value of the current dictionary entry.
            /// </value>
            /// <exception cref="InvalidOperationException">
            /// The enumerator is positioned before the first entry of the
            /// <see cref="TypeStringDictionary"/> or after the last entry.
            /// </exception>
            DictionaryEntry IDictionaryEnumerator.Entry { get { return (DictionaryEntry)Entry; } }

            /// <summary>
            /// Gets the key of the current dictionary entry.
            /// </summary>
            /// <value>
            /// The key of the current element of the enumeration.
            /// </value>
            /// <exception cref="InvalidOperationException">
            /// The enumerator is positioned before the first entry of the
            /// <see cref="TypeStringDictionary"/> or after the last entry.
            /// </exception>
            public Type Key {
                get {
                    if (_index < 0 || _index >= _data.size)
                        throw new InvalidOperationException(SR.GetString(SR.InvalidOperation_EnumOpCantHappen));
                    return _data.keys[_index];
                }
            }

            /// <summary>
            /// Gets the key of the current dictionary entry.
            /// </summary>
            /// <value>
            /// The key of the current dictionary entry.
            /// </value>
            /// <exception cref="InvalidOperationException">
            /// The enumerator is positioned before the first entry of the
            /// <see cref="TypeStringDictionary"/> or after the last entry.
            /// </exception>
            object IDictionaryEnumerator.Key { get { return Key; } }

            /// <summary>
            /// Gets the value of the current dictionary entry.
            /// </summary>
            /// <value>
            /// The value of the current dictionary entry.
            /// </value>
            /// <exception cref="InvalidOperationException">
            /// The enumerator is positioned before the first entry of the
            /// <see cref="TypeStringDictionary"/> or after the last entry.
            /// </exception>
            public string Value {
                get {
                    if (_index < 0 || _index >= _data.size)
                        throw new InvalidOperationException(SR.GetString(SR.InvalidOperation_EnumOpCantHappen));
                    return _data.items[_index];
                }
            }

            /// <summary>
            /// Gets the value of the current dictionary entry.
            /// </summary>
            /// <value>
            /// The value of the current dictionary entry.
            /// </value>
            /// <exception cref="InvalidOperationException">
            /// The enumerator is positioned before the first
            /// <see cref="TypeStringPair"/> of the collection or
            /// after the last <see cref="TypeStringPair"/> of the collection.
            /// </exception>
            object IDictionaryEnumerator.Value { get { return Value; } }

            /// <summary>
            /// Advances the enumerator to the next element of the enumeration.
            /// </summary>
            /// <returns>
            /// <c>true</c> if the enumerator was successfully advanced to the
            /// next element; <c>false</c> if the enumerator has reached the end of
            /// the enumeration.
            /// </returns>
            /// <exception cref="InvalidOperationException">
            /// The collection was modified after the enumerator was created.
            /// </exception>
            public bool MoveNext() {
                // Throws once the count has changed, even if the enumerator has already run past
                // the end.
                if (_count != _data.size)
                    throw new InvalidOperationException(SR.GetString(SR.InvalidOperation_EnumFailedVersion));
                // Index moves past the count at the end and stays past it, so Current then throws
                // instead of returning a stale pair.
                return ++_index < _count;
            }

            /// <summary>
            /// Sets the enumerator to its initial position, which is before the
            /// first element on the <see cref="TypeStringDictionary"/>.
            /// </summary>
            public void Reset() {
                // Takes a new snapshot of the count, so Reset also makes an enumerator usable
                // again after the list has changed.
                _count = _data.size;
                _index = -1;
            }

        }

        /// <summary>
        /// Traversal based on the Type's.
        /// </summary>
        [Serializable()]
        private sealed class KeyEnumerator : ITypeEnumerator, System.Collections.IEnumerator {
            readonly FT _data;
            int _count;
            int _index;

            internal KeyEnumerator(FT data) {
                _data = data;
                _count = data.size;
                _index = -1;
            }

            /// <summary>
            /// Gets the key of the current dictionary entry.
            /// </summary>
            /// <value>
            /// The key of the current dictionary entry.
            /// </value>
            /// <exception cref="InvalidOperationException">
            /// The enumerator is positioned before the first entry of the
            /// <see cref="TypeStringDictionary"/> or after the last entry.
            /// </exception>
            public Type Current {
                get {
                    if (_index < 0 || _index >= _data.size)
                        throw new InvalidOperationException(SR.GetString(SR.InvalidOperation_EnumOpCantHappen));
                    return _data.keys[_index];
                }
            }

            /// <summary>
            /// Gets the key of the current dictionary entry.
            /// </summary>
            /// <value>
            /// The key of the current element of the enumeration.
            /// </value>
            /// <exception cref="InvalidOperationException">
            /// The enumerator is positioned before the first entry of the
            /// <see cref="TypeStringDictionary"/> or after the last entry.
            /// </exception>
            object IEnumerator.Current { get { return Current; } }

            /// <summary>
            /// Advances the enumerator to the next element of the enumeration.
            /// </summary>
            /// <returns>
            /// <c>true</c> if the enumerator was successfully advanced to the
            /// next element; <c>false</c> if the enumerator has reached the end of
            /// the enumeration.
            /// </returns>
            /// <exception cref="InvalidOperationException">
            /// The collection was modified after the enumerator was created.
            /// </exception>
            public bool MoveNext() {
                if (_count != _data.size)
                    throw new InvalidOperationException(SR.GetString(SR.InvalidOperation_EnumFailedVersion));
                return ++_index < _count;
            }

            /// <summary>
            /// Sets the enumerator to its initial position, which is before the
            /// first element on the <see cref="TypeStringDictionary"/>.
            /// </summary>
            public void Reset() {
                _count = _data.size;
                _index = -1;
            }

        }

        /// <summary>
        /// Traversal based on the string's.
        /// </summary>
        [Serializable()]
        private sealed class ValueEnumerator : IStringEnumerator, System.Collections.IEnumerator {
            readonly FT _data;
            int _count;
            int _index;

            internal ValueEnumerator(FT data) {
                _data = data;
                _count = data.size;
                _index = -1;
            }

            /// <summary>
            /// Gets the value of the current dictionary entry.
            /// </summary>
            /// <value>
            /// The value of the current dictionary entry.
            /// </value>
            /// <exception cref="InvalidOperationException">
            /// The enumerator is positioned before the first entry of the
            /// <see cref="TypeStringDictionary"/> or after the last entry.
            /// </exception>
            public string Current {
                get {
                    if (_index < 0 || _index >= _data.size)
                        throw new InvalidOperationException(SR.GetString(SR.InvalidOperation_EnumOpCantHappen));
                    return _data.items[_index];
                }
            }

            /// <summary>
            /// Gets the value of the current dictionary entry.
            /// </summary>
            /// <value>
            /// The value of the current element of the enumeration.
            /// </value>
            /// <exception cref="InvalidOperationException">
            /// The enumerator is positioned before the first entry of the
            /// <see cref="TypeStringDictionary"/> or after the last entry.
            /// </exception>
            object IEnumerator.Current { get { return Current; } }

            /// <summary>
            /// Advances the enumerator to the next element of the enumeration.
            /// </summary>
            /// <returns>
            /// <c>true</c> if the enumerator was successfully advanced to the
            /// next element; <c>false</c> if the enumerator has reached the end of
            /// the enumeration.
            /// </returns>
            /// <exception cref="InvalidOperationException">
            /// The collection was modified after the enumerator was created.
            /// </exception>
            public bool MoveNext() {
                if (_count != _data.size)
                    throw new InvalidOperationException(SR.GetString(SR.InvalidOperation_EnumFailedVersion));
                return ++_index < _count;
            }

            /// <summary>
            /// Sets the enumerator to its initial position, which is before the
            /// first element on the <see cref="TypeStringDictionary"/>.
            /// </summary>
            public void Reset() {
                _count = _data.size;
                _index = -1;
            }

        }

        #endregion

        #region Data

        /// <summary>
        /// Data holder class
        /// </summary>
        [Serializable()]
        private sealed class FT {
            /// <summary>
            /// Used both for the first allocation and whenever the arrays are empty or shrunk to
            /// zero.
            /// </summary>
            public const int DEFAULT_CAPACITY = 16;
            public Type[] keys;
            public string[] items;
            public int size;
            /// <summary>
            /// The cached views are left out of serialization and are rebuilt lazily by GetKeyList
            /// and GetValueList.
            /// </summary>
            [NonSerialized]
            public KeyList keyList;
            [NonSerialized]
            public ValueList valueList;

            public FT() {
            }

            /// <summary>
            /// Validates a destination array for a copy of all size entries, but copies nothing
            /// itself; each CopyTo calls this first and then writes the elements. The early return
            /// lets an empty list copy into an empty array at index zero, which the index-range
            /// check below would otherwise reject.
            /// </summary>
            public void copyTo(Array array, int arrayIndex) {
                if (array==null)
                    throw new ArgumentNullException(SR.GetString(SR.ArgumentNull_Array));
                if (array.Rank>1)
                    throw new ArgumentException(SR.GetString(SR.Arg_RankMultiDimNotSupported),SR.GetString(SR.ArgumentNull_Array));
                if (arrayIndex==0 && size==0)
                    return;
                if(arrayIndex<0)
                    throw new ArgumentOutOfRangeException(SR.GetString(SR.ArgumentOutOfRange_NeedNonNegNum),
                        arrayIndex, SR.GetString(SR.ArgumentOutOfRange_Generic));
                // Rejects an index at or past the end, even when the list is empty but arrayIndex
                // is not zero. For example, copying an empty list into a 3-slot array at index 3
                // throws.
                if(arrayIndex>=array.Length)
                    throw new ArgumentException(SR.GetString(SR.ArgumentOutOfRange_Index),SR.GetString(SR.ArgumentOutOfRange_NeedNonNegNum));
                // Requires room for every entry after arrayIndex. For example, size 4 into a
                // 10-slot array fits at index 6 but fails at index 7.
                if(size>array.Length-arrayIndex)
                    throw new ArgumentException(SR.GetString(SR.ArgumentOutOfRange_Generic),SR.GetString(SR.ArgumentNull_Array));
            }

            /// <summary>
            /// Grows by doubling, or to DEFAULT_CAPACITY when the arrays are empty, but never to
            /// less than the requested capacity. For example, with 16 slots and a request for 17,
            /// the arrays become 32; with 16 slots and a request for 40, they become 40.
            /// </summary>
            public void EnsureCapacity(int capacity) {
                int capacity2 = (keys.Length == 0) ? DEFAULT_CAPACITY : keys.Length * 2;
                if (capacity2 < capacity)
                    capacity2 = capacity;
                setCapacity(capacity2);
            }
        
            /// <summary>
            /// Compares element by element in order, so the same pairs in a different order are not
            /// equal. Keys use Equals on this list's key, and null values match only null.
            /// </summary>
            public bool equalsTo(FT data) {
                int count = size;
                if (count!=data.size)
                    return false;
                var keys = this.keys;
                var dkeys = data.keys;
                var items = this.items;
                var ditems = data.items;
                for(int i=0; i<count; i++) {
                    if(!keys[i].Equals(dkeys[i]))
                        return false;
                    if(items[i]==null) {
                        if(ditems[i]!=null)
                            return false;
                    } else if(!items[i].Equals(ditems[i]))
                        return false;
                }
                return true;
            }

            /// <summary>
            /// Linear scan that returns the first match, so with duplicate keys the later ones are
            /// never found here. The key must not be null, since Equals is called on it; the public
            /// callers check this.
            /// </summary>
            public int indexOfKey(Type key) {
                int count = size;
                var keys = this.keys;
                for (int i = 0; i < count; i++) {
                    if (key.Equals(keys[i]))
                        return i;
                }
                return -1;
            }
            /// <summary>
            /// Splits on null because value.Equals cannot be called on a null value; null matches
            /// the first null slot. Returns the first match or -1.
            /// </summary>
            public int indexOfValue(string value) {
                if(value==null) {
                    int count = size;
                    var items = this.items;
                    for (int i = 0; i < count; i++) {
                        if (items[i] == null)
                            return i;
                    }
                } else {
                    int count = size;
                    var items = this.items;
                    for (int i = 0; i < count; i++) {
                        if (value.Equals(items[i]))
                            return i;
                    }
                }
                return -1;
            }

            /// <summary>
            /// Reallocates both parallel arrays to exactly value slots and copies the first size
            /// entries. A request of zero does not give empty arrays; it gives fresh
            /// DEFAULT_CAPACITY arrays, so TrimToSize on an empty list leaves sixteen slots.
            /// Callers must not pass a value below size, or the copy overruns the new arrays.
            /// </summary>
            public void setCapacity(int value) {
                if (value == keys.Length)
                    return;
                // With value zero, the old arrays are replaced without copying, which holds no
                // data loss only because Capacity and TrimToSize both guarantee size is zero here.
                if (value == 0) {
                    keys = new Type[DEFAULT_CAPACITY];
                    items = new string[DEFAULT_CAPACITY];
                    return;
                }
                Type[] newKeys = new Type[value];
                string[] newItems = new string[value];
                Array.Copy(keys, newKeys, size);
                keys = newKeys;
                Array.Copy(items, newItems, size);
                items = newItems;
            }

        }

        #endregion
#pragma warning restore 1591
    }
}
