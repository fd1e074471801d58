/*
 * Keeps an ordered list of ISceneGraph references in a growable array, with an optional rule
 * against holding the same reference twice. All list state (the array, the used count and the
 * uniqueness flag) lives in one nested Data object. Read-only views made by ReadOnly and
 * enumerators share that object, so they see later changes to the source list. Public mutators
 * check their arguments, enforce uniqueness through IndexOf-based checks, then grow the array
 * through Data.EnsureCapacity before shifting or copying entries. The non-generic IList,
 * ICollection and IEnumerable members cast their arguments and forward to the typed members.
 */
namespace Brivelin.MeltaBex.Collections {
    using System;
    using NineRays.Obfuscator;
    using Brivelin.PrilaZo;
    using Brivelin.MeltaBex.Public;

    [Serializable]
    public class SceneGraphList : ISceneGraphList, ISceneGraphCollection, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable, ICloneable {
        [NotObfuscate]
        private readonly Data _data;

        /// <summary>
        /// Wraps an existing Data without copying it, so a ReadOnlySceneGraphList and its source
        /// list work on the same array and count.
        /// </summary>
        private SceneGraphList(Data data) {
            _data = data;
        }

        /// <summary>
        /// Starts with an array of Data.DEFAULT_CAPACITY (16) slots and uniqueness off.
        /// </summary>
        public SceneGraphList() {
            _data = new Data();
            _data.Items = new ISceneGraph[Data.DEFAULT_CAPACITY];
        }

        /// <summary>
        /// A capacity of 0 is accepted; the first Add then grows the array to
        /// Data.DEFAULT_CAPACITY.
        /// </summary>
        public SceneGraphList(int capacity) {
            if (capacity < 0) {
                throw new BaseArgumentOutOfRangeException(A.LN.L(244386), capacity, A.LN.L(243907));
            }

            _data = new Data();
            _data.Items = new ISceneGraph[capacity];
        }

        /// <summary>
        /// Copies the entries of another list into an array sized to its Count. The source's
        /// uniqueness flag is not carried over, so the new list starts with IsUnique false.
        /// </summary>
        public SceneGraphList(SceneGraphList collection) {
            if (collection == null) {
                throw new BaseArgumentNullException(A.LN.L(243875));
            }

            _data = new Data();
            _data.Items = new ISceneGraph[collection.Count];
            // IsUnique is still false here, so AddRange copies without any duplicate check.
            AddRange(collection._data.Items, collection.Count);
        }

        public SceneGraphList(ISceneGraph[] array) {
            if (array == null) {
                throw new BaseArgumentNullException(A.LN.L(243896));
            }

            _data = new Data();
            _data.Items = new ISceneGraph[array.Length];
            AddRange(array, array.Length);
        }

        /// <summary>
        /// Setting a value below Count throws. A value equal to the current length does nothing in
        /// SetCapacity; any other value moves the first Count entries to a new array.
        /// </summary>
        public virtual int Capacity {
            get {
                return _data.Items.Length;
            }
            set {
                if (value < _data.Count) {
                    throw new BaseArgumentOutOfRangeException(A.LN.L(243353), value, A.LN.L(243370));
                }
                _data.SetCapacity(value);
            }
        }

        public int Count {
            get {
                return _data.Count;
            }
        }

        public virtual bool IsFixedSize {
            get {
                return false;
            }
        }

        public virtual bool IsReadOnly {
            get {
                return false;
            }
        }

        public bool IsSynchronized {
            get {
                return false;
            }
        }

        public virtual bool IsUnique {
            get {
                return _data.IsUnique;
            }
            set {
                // Turning uniqueness on first scans the current entries and throws if any
                // reference occurs twice, which leaves the flag unchanged. Turning it off needs no
                // check.
                if (value == _data.IsUnique) {
                    return;
                }

                if (value) {
                    ValidateIsUnique();
                }
                _data.IsUnique = value;
            }
        }

        public virtual ISceneGraph this[int index] {
            get {
                if (index < 0) {
                    throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(247809));
                }
                if (index >= _data.Count) {
                    throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(247922));
                }
                return _data.Items[index];
            }
            set {
                if (index < 0) {
                    throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(248045));
                }
                if (index >= _data.Count) {
                    throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(248158));
                }
                // Passing index as the allowed position lets a slot be reassigned the reference it
                // already holds. The same reference sitting elsewhere in the list is still
                // rejected.
                if (_data.IsUnique) {
                    ValidateAbsence(value, index);
                }

                _data.Items[index] = value;
            }
        }

        object System.Collections.IList.this[int index] {
            get {
                return this[index];
            }
            set {
                this[index] = (ISceneGraph)value;
            }
        }

        /// <summary>
        /// Returns the shared Data, so locking on a list or on a read-only view of it takes the
        /// same lock.
        /// </summary>
        public object SyncRoot {
            get {
                return _data;
            }
        }

        // methods supported by System.Collection.IList {
        public virtual int Add(ISceneGraph value) {
            // The duplicate check runs before any change, so a rejected value leaves the list
            // untouched.
            if (_data.IsUnique) {
                ValidateAbsence(value);
            }

            int index = _data.Count;
            // Grows only when the array is full; EnsureCapacity doubles it, so a full 16-slot
            // array becomes 32.
            if (index == _data.Items.Length) {
                _data.EnsureCapacity(index + 1);
            }

            _data.Items[index] = value;
            // Post-increment returns the old Count, which is the index the value was stored at, as
            // IList.Add expects.
            return _data.Count++;
        }

        int System.Collections.IList.Add(object item) {
            return Add((ISceneGraph)item);
        }

        public virtual void AddRange(SceneGraphList collection) {
            if (collection == null) {
                throw new BaseArgumentNullException(A.LN.L(243875));
            }

            AddRange(collection._data.Items, collection.Count);
        }

        public virtual void AddRange(ISceneGraph[] array) {
            if (array == null) {
                throw new BaseArgumentNullException(A.LN.L(243896));
            }

            AddRange(array, array.Length);
        }

        /// <summary>
        /// Searches only the first Count entries. The result is meaningful only if they are sorted
        /// with the same comparer; a negative result is the bitwise complement of the insertion
        /// point, as Array.BinarySearch defines.
        /// </summary>
        public int BinarySearch(ISceneGraph value, System.Collections.IComparer comparer) {
            return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
        }

        public int BinarySearch(int index, int count, ISceneGraph value, System.Collections.IComparer comparer) {
            if (index < 0) {
                throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
            }
            if (count < 0) {
                throw new BaseArgumentOutOfRangeException(A.LN.L(243964), count, A.LN.L(243907));
            }
            // For example, index 2 with count 3 needs a Count of at least 5.
            if (index + count > _data.Count) {
                throw new ArgumentException(A.LN.L(243975));
            }

            return Array.BinarySearch(_data.Items, index, count, value, comparer);
        }

        public virtual void Clear() {
            if (_data.Count == 0) {
                return;
            }

            // Only the used slots are cleared, so the array keeps no stale references; capacity is
            // unchanged.
            Array.Clear(_data.Items, 0, _data.Count);
            _data.Count = 0;
        }

        /// <summary>
        /// Makes a shallow copy: a new array of exactly Count slots holding the same references,
        /// plus the uniqueness flag. A clone of an empty list has capacity 0.
        /// </summary>
        public virtual object Clone() {
            var res = new SceneGraphList(_data.Count);
            Array.Copy(_data.Items, 0, res._data.Items, 0, _data.Count);
            res._data.Count = _data.Count;
            res._data.IsUnique = _data.IsUnique;
            return res;
        }

        public bool Contains(ISceneGraph value) {
            return (IndexOf(value) >= 0);
        }

        bool System.Collections.IList.Contains(object item) {
            return Contains((ISceneGraph)item);
        }

        /// <summary>
        /// Both typed overloads route through the explicit ICollection.CopyTo, so all argument
        /// checks happen in Data.ValidateCopyTo.
        /// </summary>
        public void CopyTo(ISceneGraph[] array) {
            ((System.Collections.ICollection)this).CopyTo(array, 0);
        }

        public void CopyTo(ISceneGraph[] array, int arrayIndex) {
            ((System.Collections.ICollection)this).CopyTo(array, arrayIndex);
        }

        void System.Collections.ICollection.CopyTo(Array array, int arrayIndex) {
            _data.ValidateCopyTo(array, arrayIndex);
            Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
        }

        /// <summary>
        /// The enumerator reads the shared Data directly rather than a copy, and records Count so
        /// later additions or removals can be detected.
        /// </summary>
        public ISceneGraphEnumerator GetEnumerator() {
            return new Enumerator(_data);
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
            return (System.Collections.IEnumerator)GetEnumerator();
        }

        /// <summary>
        /// Compares with the == operator on the interface type, which is reference comparison, so
        /// two distinct objects equal by value are not matched to each other. Returns the first
        /// matching position, and null matches null entries.
        /// </summary>
        public int IndexOf(ISceneGraph value) {
            int count = _data.Count;
            ISceneGraph[] items = _data.Items;
            if (value == null) {
                for (int index = 0; index < count; index++) {
                    if (items[index] == null) {
                        return index;
                    }
                }
                return -1;
            }

            for (int index = 0; index < count; index++) {
                if (value == items[index]) {
                    return index;
                }
            }
            return -1;
        }

        int System.Collections.IList.IndexOf(object item) {
            return IndexOf((ISceneGraph)item);
        }

        /// <summary>
        /// index may equal Count, which appends at the end.
        /// </summary>
        public virtual void Insert(int index, ISceneGraph value) {
            int count = _data.Count;
            if (index < 0) {
                throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
            }
            if (index > count) {
                throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(244062));
            }

            // Uniqueness is checked before the array grows or entries shift, so a rejected insert
            // leaves the list unchanged.
            if (_data.IsUnique) {
                ValidateAbsence(value);
            }

            if (count == _data.Items.Length) {
                _data.EnsureCapacity(count + 1);
            }

            // Shifts entries from index onward one slot to the right; with Count 5 and index 2,
            // items 2..4 move to 3..5.
            if (index < count) {
                Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
            }

            _data.Items[index] = value;
            _data.Count++;
        }

        void System.Collections.IList.Insert(int index, object item) {
            Insert(index, (ISceneGraph)item);
        }
        // }
        // methods supported by System.Collection.IList

        public static SceneGraphList ReadOnly(SceneGraphList collection) {
            // The view wraps the same Data as collection, so later changes to collection show
            // through the view, while the view's own mutators throw.
            if (collection == null) {
                throw new BaseArgumentNullException(A.LN.L(243875));
            }

            return new ReadOnlySceneGraphList(collection._data);
        }

        /// <summary>
        /// Removes only the first occurrence found by IndexOf; a value that is not present is
        /// ignored without error.
        /// </summary>
        public void Remove(ISceneGraph value) {
            int index = IndexOf(value);
            if (index >= 0) {
                RemoveAt(index);
            }
        }

        void System.Collections.IList.Remove(object item) {
            Remove((ISceneGraph)item);
        }

        public virtual void RemoveAt(int index) {
            if (index < 0) {
                throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
            }
            if (index >= _data.Count) {
                throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(244121));
            }

            int count;
            ISceneGraph[] items;
            // Count is decremented first so that it names the last used slot. After entries shift
            // left, that slot is set to null so the array holds no leftover reference.
            count = --_data.Count;
            items = _data.Items;
            if (index < count) {
                Array.Copy(items, index + 1, items, index, count - index);
            }
            items[count] = null;
        }

        public virtual void RemoveRange(int index, int count) {
            if (index < 0) {
                throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
            }
            if (count < 0) {
                throw new BaseArgumentOutOfRangeException(A.LN.L(243964), count, A.LN.L(243907));
            }
            if (index + count > _data.Count) {
                throw new ArgumentException(A.LN.L(243975));
            }

            if (count == 0) {
                return;
            }

            // Example: with Count 10, index 2 and count 3, Count becomes 7, items 5..9 move to
            // 2..6, and slots 7..9 are cleared.
            _data.Count -= count;
            if (index < _data.Count) {
                Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
            }
            Array.Clear(_data.Items, _data.Count, count);
        }

        public virtual void Reverse() {
            if (_data.Count > 1) {
                Array.Reverse(_data.Items, 0, _data.Count);
            }
        }

        public virtual void Reverse(int index, int count) {
            if (index < 0) {
                throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
            }
            if (count < 0) {
                throw new BaseArgumentOutOfRangeException(A.LN.L(243964), count, A.LN.L(243907));
            }
            if (index + count > _data.Count) {
                throw new ArgumentException(A.LN.L(243975));
            }

            // A range of 0 or 1 items is already in order, so Array.Reverse is skipped.
            if ((count > 1) && (_data.Count > 1)) {
                Array.Reverse(_data.Items, index, count);
            }
        }

        public virtual void Sort() {
            if (_data.Count > 1) {
                // Uses the default comparer, so the stored objects must implement IComparable or
                // Array.Sort throws InvalidOperationException.
                Array.Sort(_data.Items, 0, _data.Count);
            }
        }

        public virtual void Sort(System.Collections.IComparer comparer) {
            if (_data.Count > 1) {
                Array.Sort(_data.Items, 0, _data.Count, comparer);
            }
        }

        public virtual void Sort(int index, int count, System.Collections.IComparer comparer) {
            if (index < 0) {
                throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
            }
            if (count < 0) {
                throw new BaseArgumentOutOfRangeException(A.LN.L(243964), count, A.LN.L(243907));
            }
            if (index + count > _data.Count) {
                throw new ArgumentException(A.LN.L(243975));
            }

            if ((count > 1) && (_data.Count > 1)) {
                Array.Sort(_data.Items, index, count, comparer);
            }
        }

        /// <summary>
        /// Returns a new array of exactly Count entries that does not follow later list changes,
        /// though it holds the same references.
        /// </summary>
        public ISceneGraph[] ToArray() {
            var res = new ISceneGraph[_data.Count];
            Array.Copy(_data.Items, res, _data.Count);
            return res;
        }

        /// <summary>
        /// Shrinks the array to Count. On an empty list SetCapacity treats 0 specially and
        /// allocates a default-size array instead.
        /// </summary>
        public virtual void TrimToSize() {
            _data.SetCapacity(_data.Count);
        }

        /// <summary>
        /// Shared by the constructors and the public AddRange overloads. count limits how much of
        /// array is read, so a source list's unused slots are skipped.
        /// </summary>
        private void AddRange(ISceneGraph[] array, int count) {
            if (count == 0) {
                return;
            }

            if (_data.IsUnique) {
                // Each incoming item is checked against the current entries and against the items
                // before it in the incoming array.
                for (int index = 0; index < count; index++) {
                    ValidateAbsence(array[index]);
                    for (int j = 0; j < index; j++) {
                        if (array[index] == array[j]) {
                            throw new NotSupportedException(A.LN.L(244279));
                        }
                    }
                }
            }

            // Grows once for the whole batch. For example, with Count 14 and 16 slots, adding 5
            // asks for at least 19, and doubling gives 32.
            if (_data.Count + count > _data.Items.Length) {
                _data.EnsureCapacity(_data.Count + count);
            }

            Array.Copy(array, 0, _data.Items, _data.Count, count);
            _data.Count += count;
        }

        private void ValidateIsUnique() {
            var items = _data.Items;
            // Walks from the end. IndexOf returns the first position of a reference, so a result
            // smaller than ii means an earlier copy exists. Entries A, B, A give IndexOf(A) = 0 <
            // 2 and throw. Position 0 needs no check.
            for (int ii = _data.Count - 1; ii > 0; ii--) {
                if (IndexOf(items[ii]) < ii) {
                    throw new InvalidOperationException(A.LN.L(244188));
                }
            }
        }

        /// <summary>
        /// Used by Add, Insert and AddRange; the list must not hold the value anywhere, null
        /// included.
        /// </summary>
        private void ValidateAbsence(ISceneGraph sceneGraph) {
            if (IndexOf(sceneGraph) >= 0) {
                throw new NotSupportedException(A.LN.L(244279));
            }
        }

        private void ValidateAbsence(ISceneGraph sceneGraph, int allowedIndex) {
            int index = IndexOf(sceneGraph);
            if ((index >= 0) && (index != allowedIndex)) {
                throw new NotSupportedException(A.LN.L(244279));
            }
        }

        /// <summary>
        /// Holds the array, the used count and the uniqueness flag. Slots at Count and beyond are
        /// left null by the removal methods and by newly allocated arrays.
        /// </summary>
        [Serializable]
        [NotObfuscate]
        private sealed class Data {
            [NotObfuscate]
            public const int DEFAULT_CAPACITY = 16;

            [NotObfuscate]
            public ISceneGraph[] Items;
            [NotObfuscate]
            public int Count;
            [NotObfuscate]
            public bool IsUnique;

            public Data() {
            }

            public void ValidateCopyTo(Array array, int arrayIndex) {
                if (array == null) {
                    throw new BaseArgumentNullException(A.LN.L(243896));
                }
                if (array.Rank > 1) {
                    throw new ArgumentException(A.LN.L(250221), A.LN.L(243896));
                }
                // An empty list with arrayIndex 0 passes even for a zero-length array, which the
                // arrayIndex >= array.Length check below would otherwise reject.
                if ((arrayIndex == 0) && (Count == 0)) {
                    return;
                }
                if (arrayIndex < 0) {
                    throw new BaseArgumentOutOfRangeException(A.LN.L(250294), arrayIndex, A.LN.L(243907));
                }
                if (arrayIndex >= array.Length) {
                    throw new ArgumentException(A.LN.L(250315), A.LN.L(250294));
                }
                // Example: copying Count 4 into an array of length 10 needs an arrayIndex of 6 or
                // less.
                if (Count > array.Length - arrayIndex) {
                    throw new ArgumentException(A.LN.L(250396), A.LN.L(243896));
                }
            }

            public void EnsureCapacity(int min_value) {
                // Doubles the current length, or starts at DEFAULT_CAPACITY from an empty array,
                // and uses min_value when doubling is still too small.
                int new_capacity = Items.Length == 0 ? DEFAULT_CAPACITY : Items.Length * 2;
                if (new_capacity < min_value) {
                    new_capacity = min_value;
                }

                SetCapacity(new_capacity);
            }

            public void SetCapacity(int value) {
                if (value == Items.Length) {
                    return;
                }

                // Zero arrives here only when Count is 0, because the Capacity setter rejects
                // values below Count and TrimToSize passes Count. So allocating a fresh
                // default-size array loses nothing.
                if (value == 0) {
                    Items = new ISceneGraph[DEFAULT_CAPACITY];
                } else {
                    var new_items = new ISceneGraph[value];
                    // Copies only the used entries.
                    Array.Copy(Items, new_items, Count);
                    Items = new_items;
                }
            }
        }

        /// <summary>
        /// Walks the shared Data starting from index -1, so MoveNext must be called before Current
        /// is read.
        /// </summary>
        [Serializable]
        private sealed class Enumerator : ISceneGraphEnumerator, System.Collections.IEnumerator {
            private readonly Data _data;
            private int _count;
            private int _index;

            internal Enumerator(Data list) {
                _data = list;
                _count = list.Count;
                _index = -1;
            }

            public ISceneGraph Current {
                get {
                    if ((_index < 0) || (_index >= _data.Count)) {
                        throw new InvalidOperationException(A.LN.L(250503));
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
                // Throws if the list's Count changed since creation or the last Reset. Replacing
                // an entry through the indexer leaves Count equal and is not detected.
                if (_count != _data.Count) {
                    throw new InvalidOperationException(A.LN.L(250588));
                }

                return (++_index < _count);
            }

            /// <summary>
            /// Re-reads Count so enumeration can restart after the list has changed.
            /// </summary>
            public void Reset() {
                _count = _data.Count;
                _index = -1;
            }
        }

        /// <summary>
        /// Each overridden mutator throws NotSupportedException, while reads go to the base class
        /// on the shared Data. Remove reaches the overridden RemoveAt and throws when the value is
        /// present.
        /// </summary>
        private sealed class ReadOnlySceneGraphList : SceneGraphList {
            public ReadOnlySceneGraphList(Data data) : base(data) {
            }

            public override int Capacity {
                get {
                    return base.Capacity;
                }
                set {
                    throw new NotSupportedException(A.LN.L(250695));
                }
            }

            public override bool IsFixedSize {
                get {
                    return true;
                }
            }

            public override bool IsReadOnly {
                get {
                    return true;
                }
            }

            public override bool IsUnique {
                get {
                    return base.IsUnique;
                }
                set {
                    throw new NotSupportedException(A.LN.L(250695));
                }
            }

            public override ISceneGraph this[int index] {
                get {
                    return base[index];
                }
                set {
                    throw new NotSupportedException(A.LN.L(250695));
                }
            }

            public override int Add(ISceneGraph value) {
                throw new NotSupportedException(A.LN.L(250695));
            }
            public override void AddRange(SceneGraphList collection) {
                throw new NotSupportedException(A.LN.L(250695));
            }
            public override void AddRange(ISceneGraph[] array) {
                throw new NotSupportedException(A.LN.L(250695));
            }
            public override void Clear() {
                throw new NotSupportedException(A.LN.L(250695));
            }

            /// <summary>
            /// Clones the shared data into a new Data and wraps that in a new read-only view, so
            /// the copy no longer follows the source list.
            /// </summary>
            public override object Clone() {
                return new ReadOnlySceneGraphList(((SceneGraphList)base.Clone())._data);
            }
            public override void Insert(int index, ISceneGraph value) {
                throw new NotSupportedException(A.LN.L(250695));
            }
            public override void RemoveAt(int index) {
                throw new NotSupportedException(A.LN.L(250695));
            }
            public override void RemoveRange(int index, int count) {
                throw new NotSupportedException(A.LN.L(250695));
            }
            public override void Reverse() {
                throw new NotSupportedException(A.LN.L(250695));
            }
            public override void Reverse(int index, int count) {
                throw new NotSupportedException(A.LN.L(250695));
            }
            public override void Sort() {
                throw new NotSupportedException(A.LN.L(250695));
            }
            public override void Sort(System.Collections.IComparer comparer) {
                throw new NotSupportedException(A.LN.L(250695));
            }
            public override void Sort(int index, int count, System.Collections.IComparer comparer) {
                throw new NotSupportedException(A.LN.L(250695));
            }
            public override void TrimToSize() {
                throw new NotSupportedException(A.LN.L(250695));
            }
        }
    }
}
