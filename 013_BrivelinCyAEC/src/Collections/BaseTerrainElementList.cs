/*
 * Keeps BaseTerrainElement references in a growable array and offers list operations on them: add,
 * insert, remove, search, sort, reverse and copy. All state lives in one nested Data object
 * holding the backing array, the live Count and an IsUnique flag. The list, its enumerators and
 * any read-only wrapper made by ReadOnly share that object, so a change made through the writable
 * list shows up in all of them. Growth goes through Data.EnsureCapacity, which doubles the array
 * or jumps straight to the size needed. While IsUnique is on, each path that stores an element
 * first looks for an equal one and throws before changing anything.
 */
using System;
using System.Runtime.CompilerServices;
using Brivelin.CyAEC.Elements.Terrain;
using Brivelin.PrilaZo;
using Strings = Brivelin.CyAEC.Collections.BaseTerrainElementListStrings;
using NineRays.Obfuscator;

// ReSharper disable All
namespace Brivelin.CyAEC.Collections
{
    /// <summary>
    /// Only slots 0 to Count-1 of the backing array hold elements. Every bounds check, search, sort
    /// and copy is limited to that range, and the spare capacity after it is always null.
    /// </summary>
    [Serializable]
    public class BaseTerrainElementList : IBaseTerrainElementList, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable, ICloneable
    {
        /// <summary>
        /// This field is the only state the list has. It is readonly, so a list stays bound to one
        /// Data object, and that object may be shared with a ReadOnlyList wrapper.
        /// </summary>
        [NotObfuscate]
        private readonly Data _data;
        /// <summary>
        /// Wraps an existing Data without copying it. ReadOnlyList uses this so that the wrapper
        /// sees the source list's array and Count directly.
        /// </summary>
        private BaseTerrainElementList(Data data)
        {
            _data = data;
        }
        public BaseTerrainElementList()
        {
            _data = new Data();
            // This default matches Data.DefaultCapacity and the size EnsureCapacity uses for an empty array.
            _data.Items = new BaseTerrainElement[Data.DefaultCapacity];
        }
        /// <summary>
        /// A capacity of 0 is allowed and gives an empty array. The first Add then calls
        /// EnsureCapacity(1), which picks DefaultCapacity because the length is 0, so the list
        /// grows to 16 slots.
        /// </summary>
        public BaseTerrainElementList(int capacity)
        {
            if (capacity < 0)
            {
                throw new BaseArgumentOutOfRangeException(Strings.Z11260, capacity, Strings.Z34575);
            }
            _data = new Data();
            _data.Items = new BaseTerrainElement[capacity];
        }
        public BaseTerrainElementList(BaseTerrainElementList collection)
        {
            if (collection == null)
            {
                throw new BaseArgumentNullException(Strings.Z6151);
            }
            _data = new Data();
            // The array is sized exactly to the source Count, so AddItems never needs to grow it.
            // The new Data starts with IsUnique false, so the source's flag is not carried over
            // and no uniqueness check runs.
            _data.Items = new BaseTerrainElement[collection.Count];
            // Only the first Count slots of the source's backing array are read, so its spare
            // capacity is ignored.
            AddItems(collection._data.Items, collection.Count);
        }
        public BaseTerrainElementList(BaseTerrainElement[] array)
        {
            if (array == null)
            {
                throw new BaseArgumentNullException(Strings.Z20564);
            }
            _data = new Data();
            _data.Items = new BaseTerrainElement[array.Length];
            AddItems(array, array.Length);
        }
        public virtual int Capacity
        {
            get { return _data.Items.Length; }
            // Refuses any value below Count so that no stored element is cut off. Setting a value
            // of 0 on an empty list still leaves a 16-slot array, because SetCapacity treats 0 as
            // a request for DefaultCapacity.
            set
            {
                if (value < _data.Count)
                {
                    throw new BaseArgumentOutOfRangeException(Strings.Z33791, value, Strings.Z34575);
                }
                _data.SetCapacity(value);
            }
        }
        public int Count
        {
            get { return _data.Count; }
        }
        public virtual bool IsFixedSize
        {
            get { return false; }
        }
        public virtual bool IsReadOnly
        {
            get { return false; }
        }
        public bool IsSynchronized
        {
            get { return false; }
        }
        public virtual bool IsUnique
        {
            get { return _data.IsUnique; }
            set
            {
                if (value == _data.IsUnique)
                {
                    return;
                }
                // The whole list is checked before the flag is switched on. If a duplicate exists,
                // CheckAllUnique throws and IsUnique keeps its old value false. Switching the flag
                // off needs no check.
                if (value)
                {
                    CheckAllUnique();
                }
                _data.IsUnique = value;
            }
        }
        public virtual BaseTerrainElement this[int index]
        {
            get
            {
                if (index < 0)
                {
                    throw new BaseArgumentOutOfRangeException(Strings.Z38559, index, Strings.Z34575);
                }
                // The index is compared with Count, not with the array length, so slots past the
                // last element cannot be read or written.
                if (index >= _data.Count)
                {
                    throw new BaseArgumentOutOfRangeException(Strings.Z38559, index, Strings.Z38982);
                }
                return _data.Items[index];
            }
            set
            {
                if (index < 0)
                {
                    throw new BaseArgumentOutOfRangeException(Strings.Z38559, index, Strings.Z34575);
                }
                if (index >= _data.Count)
                {
                    throw new BaseArgumentOutOfRangeException(Strings.Z38559, index, Strings.Z38982);
                }
                if (_data.IsUnique)
                {
                    // The index is passed along so that putting an element back into the slot it
                    // already occupies is not rejected as a duplicate.
                    CheckUnique(value, index);
                }
                _data.Items[index] = value;
            }
        }
        /// <summary>
        /// The casts throw InvalidCastException for an object that is not a BaseTerrainElement. A
        /// null reference casts to null and is accepted.
        /// </summary>
        object System.Collections.IList.this[int index]
        {
            get { return this[index]; }
            set { this[index] = (BaseTerrainElement)value; }
        }
        public object SyncRoot
        {
            // The shared Data object serves as the lock target, so a list and its read-only
            // wrapper lock on the same object.
            get { return _data; }
        }
        public virtual int Add(BaseTerrainElement value)
        {
            if (_data.IsUnique)
            {
                CheckUnique(value);
            }
            int count = _data.Count;
            if (count == _data.Items.Length)
            {
                _data.EnsureCapacity(count + 1);
            }
            _data.Items[count] = value;
            // Post-increment returns the old Count, which is the slot just filled. For example,
            // with Count 3 the element goes to slot 3, the method returns 3, and Count becomes 4.
            return _data.Count++;
        }
        int System.Collections.IList.Add(object value)
        {
            return Add((BaseTerrainElement)value);
        }
        public virtual void AddRange(BaseTerrainElementList collection)
        {
            if (collection == null)
            {
                throw new BaseArgumentNullException(Strings.Z6151);
            }
            AddItems(collection._data.Items, collection.Count);
        }
        public virtual void AddRange(BaseTerrainElement[] array)
        {
            if (array == null)
            {
                throw new BaseArgumentNullException(Strings.Z20564);
            }
            AddItems(array, array.Length);
        }
        /// <summary>
        /// Array.BinarySearch expects the first Count items to be sorted by the same comparer. It
        /// returns the index of a match, or the bitwise complement of the insertion point when
        /// there is none.
        /// </summary>
        public int BinarySearch(BaseTerrainElement value, System.Collections.IComparer comparer)
        {
            return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
        }
        public int BinarySearch(int index, int count, BaseTerrainElement value, System.Collections.IComparer comparer)
        {
            if (index < 0)
            {
                throw new BaseArgumentOutOfRangeException(Strings.Z38559, index, Strings.Z34575);
            }
            if (count < 0)
            {
                throw new BaseArgumentOutOfRangeException(Strings.Z8242, count, Strings.Z34575);
            }
            // The range index..index+count-1 must lie inside the used part of the array. With
            // Count 5, index 3 and count 3 are rejected because 3+3 exceeds 5.
            if (index + count > _data.Count)
            {
                throw new ArgumentException(Strings.Z32491);
            }
            return Array.BinarySearch(_data.Items, index, count, value, comparer);
        }
        public virtual void Clear()
        {
            if (_data.Count == 0)
            {
                return;
            }
            // Nulls the used slots so that the list stops holding references to the removed
            // elements. The capacity stays the same.
            Array.Clear(_data.Items, 0, _data.Count);
            _data.Count = 0;
        }
        public virtual object Clone()
        {
            // Shallow copy: the new list holds the same element references and keeps IsUnique. Its
            // capacity equals Count, not the source's capacity.
            var instance = new BaseTerrainElementList(_data.Count);
            Array.Copy(_data.Items, 0, instance._data.Items, 0, _data.Count);
            instance._data.Count = _data.Count;
            instance._data.IsUnique = _data.IsUnique;
            return instance;
        }
        public bool Contains(BaseTerrainElement value)
        {
            return IndexOf(value) >= 0;
        }
        bool System.Collections.IList.Contains(object value)
        {
            return Contains((BaseTerrainElement)value);
        }
        /// <summary>
        /// Deep copy: each non-null element is replaced by its own Clone() result, and null slots
        /// stay null. Only Count is set on the new Data, so the copy always starts with IsUnique
        /// false.
        /// </summary>
        public BaseTerrainElementList Copy()
        {
            int count = _data.Count;
            var instance = new BaseTerrainElementList(count);
            var source = _data.Items;
            var target = instance._data.Items;
            for (int i = 0; i < count; i++)
            {
                if (source[i] != null)
                {
                    target[i] = (BaseTerrainElement)source[i].Clone();
                }
            }
            instance._data.Count = count;
            return instance;
        }
        public void CopyTo(BaseTerrainElement[] array)
        {
            ((System.Collections.ICollection)this).CopyTo(array, 0);
        }
        public void CopyTo(BaseTerrainElement[] array, int arrayIndex)
        {
            ((System.Collections.ICollection)this).CopyTo(array, arrayIndex);
        }
        /// <summary>
        /// Both typed CopyTo overloads end up here, so all of them share one set of argument
        /// checks.
        /// </summary>
        void System.Collections.ICollection.CopyTo(Array array, int arrayIndex)
        {
            _data.ValidateCopyTarget(array, arrayIndex);
            Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
        }
        public IBaseTerrainElementEnumerator GetEnumerator()
        {
            return new Enumerator(_data);
        }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return (System.Collections.IEnumerator)GetEnumerator();
        }
        /// <summary>
        /// Returns the first index whose element matches under the == operator, or -1 if there is
        /// none. Null is searched for separately, so a null entry can be found. Contains, Remove
        /// and every uniqueness check depend on this linear scan.
        /// </summary>
        public int IndexOf(BaseTerrainElement value)
        {
            int count = _data.Count;
            var items = _data.Items;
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
            for (int i = 0; i < count; i++)
            {
                if (value == items[i])
                {
                    return i;
                }
            }
            return -1;
        }
        int System.Collections.IList.IndexOf(object value)
        {
            return IndexOf((BaseTerrainElement)value);
        }
        public virtual void Insert(int index, BaseTerrainElement value)
        {
            int count = _data.Count;
            if (index < 0)
            {
                throw new BaseArgumentOutOfRangeException(Strings.Z38559, index, Strings.Z34575);
            }
            // An index equal to Count is allowed and appends at the end, so no shift is needed.
            if (index > count)
            {
                throw new BaseArgumentOutOfRangeException(Strings.Z38559, index, Strings.Z33114);

            }
            if (_data.IsUnique)
            {
                CheckUnique(value);
            }
            if (count == _data.Items.Length)
            {
                _data.EnsureCapacity(count + 1);
            }
            if (index < count)
            {
                // Shifts the tail right by one to open the slot. With Count 4 and index 1, slots 1
                // to 3 move to slots 2 to 4. This step comes after EnsureCapacity, so slot Count
                // always exists.
                Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
            }
            _data.Items[index] = value;
            _data.Count++;
        }
        void System.Collections.IList.Insert(int index, object value)
        {
            Insert(index, (BaseTerrainElement)value);
        }
        /// <summary>
        /// The wrapper shares the source's Data rather than copying it. Later changes made through
        /// the original list are visible through the wrapper, and its enumerators fail in the same
        /// way.
        /// </summary>
        public static BaseTerrainElementList ReadOnly(BaseTerrainElementList collection)
        {
            if (collection == null)
            {
                throw new BaseArgumentNullException(Strings.Z6151);
            }
            return new ReadOnlyList(collection._data);
        }
        /// <summary>
        /// Removes only the first match. If the value is absent, nothing happens and nothing is
        /// thrown.
        /// </summary>
        public void Remove(BaseTerrainElement value)
        {
            int index = IndexOf(value);
            if (index >= 0)
            {
                RemoveAt(index);
            }
        }
        void System.Collections.IList.Remove(object value)
        {
            Remove((BaseTerrainElement)value);
        }
        public virtual void RemoveAt(int index)
        {
            if (index < 0)
            {
                throw new BaseArgumentOutOfRangeException(Strings.Z38559, index, Strings.Z34575);
            }
            if (index >= _data.Count)
            {
                throw new BaseArgumentOutOfRangeException(Strings.Z38559, index, Strings.Z38982);
            }
            int count;
            BaseTerrainElement[] items;
            // Count is lowered first so that it becomes the index of the last old slot. With Count
            // 5 and index 1, Count becomes 4, slots 2 to 4 move to slots 1 to 3, and slot 4 is
            // then set to null.
            count = --_data.Count;
            items = _data.Items;
            if (index < count)
            {
                Array.Copy(items, index + 1, items, index, count - index);
            }
            items[count] = null;
        }
        public virtual void RemoveRange(int index, int count)
        {
            if (index < 0)
            {
                throw new BaseArgumentOutOfRangeException(Strings.Z38559, index, Strings.Z34575);
            }
            if (count < 0)
            {
                throw new BaseArgumentOutOfRangeException(Strings.Z8242, count, Strings.Z34575);
            }
            if (index + count > _data.Count)
            {
                throw new ArgumentException(Strings.Z32491);
            }
            if (count == 0)
            {
                return;
            }
            // Worked example: with Count 10, index 2 and count 3, Count becomes 7. The 5 items in
            // slots 5 to 9 move to slots 2 to 6. Slots 7 to 9 are then cleared so that they hold
            // no stale references.
            _data.Count -= count;
            if (index < _data.Count)
            {
                Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
            }
            Array.Clear(_data.Items, _data.Count, count);
        }
        /// <summary>
        /// A list of 0 or 1 items is already in reverse order, so nothing is done for it.
        /// </summary>
        public virtual void Reverse()
        {
            if (_data.Count > 1)
            {
                Array.Reverse(_data.Items, 0, _data.Count);
            }
        }
        public virtual void Reverse(int index, int count)
        {
            if (index < 0)
            {
                throw new BaseArgumentOutOfRangeException(Strings.Z38559, index, Strings.Z34575);
            }
            if (count < 0)
            {
                throw new BaseArgumentOutOfRangeException(Strings.Z8242, count, Strings.Z34575);
            }
            if (index + count > _data.Count)
            {
                throw new ArgumentException(Strings.Z32491);
            }
            if (count > 1 && _data.Count > 1)
            {
                Array.Reverse(_data.Items, index, count);
            }
        }
        /// <summary>
        /// With no comparer, Array.Sort relies on the elements' own IComparable. It throws
        /// InvalidOperationException if they do not implement it.
        /// </summary>
        public virtual void Sort()
        {
            if (_data.Count > 1)
            {
                Array.Sort(_data.Items, 0, _data.Count);
            }
        }
        public virtual void Sort(System.Collections.IComparer comparer)
        {
            if (_data.Count > 1)
            {
                Array.Sort(_data.Items, 0, _data.Count, comparer);
            }
        }
        public virtual void Sort(int index, int count, System.Collections.IComparer comparer)
        {
            if (index < 0)
            {
                throw new BaseArgumentOutOfRangeException(Strings.Z38559, index, Strings.Z34575);
            }
            if (count < 0)
            {
                throw new BaseArgumentOutOfRangeException(Strings.Z8242, count, Strings.Z34575);
            }
            if (index + count > _data.Count)
            {
                throw new ArgumentException(Strings.Z32491);
            }
            if (count > 1 && _data.Count > 1)
            {
                Array.Sort(_data.Items, index, count, comparer);
            }
        }
        public BaseTerrainElement[] ToArray()
        {
            // The result has exactly Count slots. It is a new array, so changing it does not
            // affect the list.
            var array = new BaseTerrainElement[_data.Count];
            Array.Copy(_data.Items, array, _data.Count);
            return array;
        }
        /// <summary>
        /// Shrinks the backing array to Count. On an empty list this asks SetCapacity for 0, which
        /// gives back a 16-slot array instead of an empty one.
        /// </summary>
        public virtual void TrimToSize()
        {
            _data.SetCapacity(_data.Count);
        }
        /// <summary>
        /// Shared by both AddRange overloads and the copying constructors. It appends the first
        /// count items of source in one block copy, growing the array at most once.
        /// </summary>
        private void AddItems(BaseTerrainElement[] source, int count)
        {
            if (count == 0)
            {
                return;
            }
            // All uniqueness checks run before anything is copied, so a rejected batch leaves the
            // list unchanged. Each item is checked against the list and also against the earlier
            // items in the same batch, so [a, b, a] fails at the second a.
            if (_data.IsUnique)
            {
                for (int i = 0; i < count; i++)
                {
                    CheckUnique(source[i]);
                    for (int j = 0; j < i; j++)
                    {
                        if (source[i] == source[j])
                        {
                            throw new NotSupportedException(Strings.Z26036);
                        }
                    }
                }
            }
            if (_data.Count + count > _data.Items.Length)
            {
                _data.EnsureCapacity(_data.Count + count);
            }
            Array.Copy(source, 0, _data.Items, _data.Count, count);
            _data.Count += count;
        }

        /// <summary>
        /// Walks from the end. An index i whose element is first found at a lower index means an
        /// earlier duplicate exists. For [a, b, a], i=2 gives IndexOf(a)=0, which is below 2, so it
        /// throws.
        /// </summary>
        private void CheckAllUnique()
        {
            var items = _data.Items;
            for (int i = _data.Count - 1; i > 0; i--)
            {
                if (IndexOf(items[i]) < i)
                {
                    throw new InvalidOperationException(Strings.Z25657);
                }
            }
        }

        /// <summary>
        /// Used for elements that are not yet in the list, as in Add, Insert and AddItems. Any
        /// existing match counts as a duplicate.
        /// </summary>
        private void CheckUnique(BaseTerrainElement value)
        {
            if (IndexOf(value) >= 0)
            {
                throw new NotSupportedException(Strings.Z26036);
            }
        }

        /// <summary>
        /// Used by the indexer setter. A match counts only if it sits at a slot other than the one
        /// being overwritten.
        /// </summary>
        private void CheckUnique(BaseTerrainElement value, int index)
        {
            int existing = IndexOf(value);
            if (existing >= 0 && existing != index)
            {
                throw new NotSupportedException(Strings.Z26036);
            }
        }

        /// <summary>
        /// The shared storage: the backing array, the number of used slots and the uniqueness flag.
        /// The list, its enumerators and ReadOnlyList all read and write these fields directly.
        /// </summary>
        [Serializable]
        [NotObfuscate]
        private sealed class Data
        {
            [NotObfuscate]
            public const int DefaultCapacity = 16;
            [NotObfuscate]
            public BaseTerrainElement[] Items;
            [NotObfuscate]
            public int Count;
            [NotObfuscate]
            public bool IsUnique;
            public Data()
            {
            }
            public void ValidateCopyTarget(Array array, int arrayIndex)
            {
                if (array == null)
                {
                    throw new BaseArgumentNullException(Strings.Z20564);
                }
                if (array.Rank > 1)
                {
                    throw new ArgumentException(Strings.Z2690, Strings.Z20564);
                }
                // An empty list copied to index 0 is accepted before the range checks run, so a
                // zero-length target array does not fail the arrayIndex >= Length test.
                if (arrayIndex == 0 && Count == 0)
                {
                    return;
                }
                if (arrayIndex < 0)
                {
                    throw new BaseArgumentOutOfRangeException(Strings.Z18133, arrayIndex, Strings.Z34575);
                }
                if (arrayIndex >= array.Length)
                {
                    throw new ArgumentException(Strings.Z18162, Strings.Z18133);
                }
                // The items must fit after arrayIndex. With Count 3, a target length of 5 and
                // arrayIndex 3, only 2 slots remain, so it throws.
                if (Count > array.Length - arrayIndex)
                {
                    throw new ArgumentException(Strings.Z18357, Strings.Z20564);
                }
            }
            /// <summary>
            /// Doubles the current length, or uses DefaultCapacity when the array is empty, but
            /// never goes below minimum. A full 16-slot list gets 32 slots on Add. Adding 40 items
            /// to it gives max(32, 56) = 56 slots.
            /// </summary>
            public void EnsureCapacity(int minimum)
            {
                int capacity = Items.Length == 0 ? DefaultCapacity : Items.Length * 2;
                if (capacity < minimum)
                {
                    capacity = minimum;
                }
                SetCapacity(capacity);
            }
            /// <summary>
            /// Copies the used part of the array into a new one of the requested size. Callers must
            /// not ask for less than Count. A request for 0 is turned into a fresh array of
            /// DefaultCapacity slots, and the elements are not copied over in that case.
            /// </summary>
            public void SetCapacity(int capacity)
            {
                if (capacity == Items.Length)
                {
                    return;
                }
                if (capacity == 0)
                {
                    Items = new BaseTerrainElement[DefaultCapacity];
                    return;
                }
                var array = new BaseTerrainElement[capacity];
                Array.Copy(Items, array, Count);
                Items = array;
            }
        }
        /// <summary>
        /// Holds the shared Data together with the Count seen at creation or at the last Reset. Any
        /// Add or removal made since then makes MoveNext throw. Overwriting a slot through the
        /// indexer does not change Count, so it goes unnoticed.
        /// </summary>
        [Serializable]
        private sealed class Enumerator : IBaseTerrainElementEnumerator, System.Collections.IEnumerator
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
            public BaseTerrainElement Current
            {
                get
                {
                    // Checks against the live Count rather than the remembered one. Before the
                    // first MoveNext, after the last one, or after the list has shrunk below the
                    // position, it throws.
                    if (_index < 0 || _index >= _data.Count)
                    {
                        throw new InvalidOperationException(Strings.Z12240);
                    }
                    return _data.Items[_index];
                }
            }
            object System.Collections.IEnumerator.Current
            {
                get { return Current; }
            }
            public bool MoveNext()
            {
                if (_count != _data.Count)
                {
                    throw new InvalidOperationException(Strings.Z12271);
                }
                int index;
                index = ++_index;
                // Returns false once the position reaches the remembered Count. The position keeps
                // growing on later calls.
                return index < _count;
            }
            /// <summary>
            /// Takes a new Count snapshot, so an enumerator that failed after a change can be used
            /// again.
            /// </summary>
            public void Reset()
            {
                _count = _data.Count;
                _index = -1;
            }
        }
        /// <summary>
        /// A view over another list's Data. Every member that would change contents, order,
        /// capacity or the uniqueness flag throws NotSupportedException. The explicit IList members
        /// call these virtual members, so the block also applies through the interface. Reading,
        /// searching, ToArray and Copy are inherited unchanged.
        /// </summary>
        private sealed class ReadOnlyList : BaseTerrainElementList
{
            public ReadOnlyList(Data data) : base(data)
            {
}
            public override int Capacity
            {
                get { return base.Capacity; }
                set { throw new NotSupportedException(Strings.Z12318); }
            }
            public override bool IsFixedSize
            {
                get { return true; }
            }
            public override bool IsReadOnly
            {
                get { return true; }
            }
            public override bool IsUnique
            {
                get { return base.IsUnique; }
                set { throw new NotSupportedException(Strings.Z12318); }
            }
            public override BaseTerrainElement this[int index]
            {
                get { return base[index]; }
                set { throw new NotSupportedException(Strings.Z12318); }
            }
            public override int Add(BaseTerrainElement value)
            {
                throw new NotSupportedException(Strings.Z12318);
            }
            public override void AddRange(BaseTerrainElementList collection)
            {
                throw new NotSupportedException(Strings.Z12318);
            }
            public override void AddRange(BaseTerrainElement[] array)
            {
                throw new NotSupportedException(Strings.Z12318);
            }
            public override void Clear()
            {
                throw new NotSupportedException(Strings.Z12318);
            }
            /// <summary>
            /// base.Clone copies the shared items into a new, separate list. Wrapping that list's
            /// Data makes the clone read-only and no longer tied to the original storage.
            /// </summary>
            public override object Clone()
            {
                return new ReadOnlyList(((BaseTerrainElementList)(base.Clone()))._data);
            }
            public override void Insert(int index, BaseTerrainElement value)
            {
                throw new NotSupportedException(Strings.Z12318);
            }
            public override void RemoveAt(int index)
            {
                throw new NotSupportedException(Strings.Z12318);
            }
            public override void RemoveRange(int index, int count)
            {
                throw new NotSupportedException(Strings.Z12318);
            }
            public override void Reverse()
            {
                throw new NotSupportedException(Strings.Z12318);
            }
            public override void Reverse(int index, int count)
            {
                throw new NotSupportedException(Strings.Z12318);
            }
            public override void Sort()
            {
                throw new NotSupportedException(Strings.Z12318);
            }
            public override void Sort(System.Collections.IComparer comparer)
            {
                throw new NotSupportedException(Strings.Z12318);
            }
            public override void Sort(int index, int count, System.Collections.IComparer comparer)
            {
                throw new NotSupportedException(Strings.Z12318);
            }
            public override void TrimToSize()
            {
                throw new NotSupportedException(Strings.Z12318);
            }
        }
    }
}
