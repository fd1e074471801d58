/*
 * Keeps an ordered, growable list of IRendererFactory references in an array with a separate
 * count, and offers the usual list, search, sort and range operations over the filled part. All
 * state lives in one private Data object. The list, its enumerators and any read-only wrapper all
 * hold that same object, so a change made through the list is seen by every holder. An optional
 * uniqueness mode makes adding, inserting and assigning reject a reference already present.
 * Non-generic IList members cast their argument and forward to the typed members.
 */
using System;
using System.Collections;
using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections {
	/// <summary>
	/// Represents a strongly typed collection of <see cref='IRendererFactory'/> objects.
	/// </summary>
	[Serializable()]
	public class RendererFactoryList : IRendererFactoryList, IRendererFactoryCollection, IList, ICollection, IEnumerable, ICloneable {

		[NineRays.Obfuscator.NotObfuscateAttribute]
		[Serializable()]
		private sealed class Data {
			public Data() {
			}

			[NineRays.Obfuscator.NotObfuscateAttribute]
			public const int DefaultCapacity = 16;

			[NineRays.Obfuscator.NotObfuscateAttribute]
			public IRendererFactory[] Items;
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public int Count;
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public bool IsUnique;
			/// <summary>
			/// Checks that a one-dimensional target can hold Count items starting at index. An
			/// empty list copied to index 0 passes, even into a zero-length array. Otherwise index
			/// must be a valid position inside the array, and the room from index to the end must
			/// be at least Count.
			/// </summary>
			public void ValidateCopyTarget(System.Array array, int index) {
                if (array == null) throw new BaseArgumentNullException(A.LN.L(243896));
				if (array.Rank > 1) throw new ArgumentException(A.LN.L(250221), A.LN.L(243896));
				if (index == 0 && Count == 0) return;
                if (index < 0) throw new BaseArgumentOutOfRangeException(A.LN.L(250294), index, A.LN.L(243907));
                if (index >= array.Length) throw new ArgumentException(A.LN.L(250315), A.LN.L(250294));
                if (Count > array.Length - index) throw new ArgumentException(A.LN.L(250396), A.LN.L(243896));
			}
			/// <summary>
			/// Grows to double the current length, or to DefaultCapacity when the array is empty,
			/// but never to less than min. With 16 slots and min 17 the new length is 32; with 0
			/// slots and min 20 it is 20.
			/// </summary>
			public void EnsureCapacity(int min) {
				int ltmp = (Items.Length == 0)? DefaultCapacity : Items.Length * 2;
				if (ltmp < min) ltmp = min;
				SetCapacity(ltmp);
			}
			/// <summary>
			/// Replaces the array with one of the given length and copies the first Count items
			/// into it; callers pass a length no smaller than Count. A request for 0 yields a
			/// DefaultCapacity array instead of an empty one, so TrimToSize on an empty list leaves
			/// 16 slots.
			/// </summary>
			public void SetCapacity(int capacity) {
				if (capacity == Items.Length) return;
				if (capacity == 0) {
					Items = new IRendererFactory[DefaultCapacity];
					return;
				}
			    var rfactorya = new IRendererFactory[capacity];
				System.Array.Copy(Items, rfactorya, Count);
				Items = rfactorya;
			}
		}
		
		[NineRays.Obfuscator.NotObfuscateAttribute]
		private readonly Data _data;
		/// <summary>
		/// Shares the given Data instead of copying it; ReadOnly and the read-only Clone use this
		/// to wrap existing storage.
		/// </summary>
		private RendererFactoryList(Data data) {
			_data = data;
		}
		public RendererFactoryList() {
			_data = new Data();
			_data.Items = new IRendererFactory[Data.DefaultCapacity];
		}
		/// <summary>
		/// A capacity of 0 gives an empty array, and the first Add then grows it to DefaultCapacity
		/// through EnsureCapacity.
		/// </summary>
		public RendererFactoryList(int capacity) {
            if (capacity < 0) throw new BaseArgumentOutOfRangeException(A.LN.L(244386), capacity, A.LN.L(243907));
			_data = new Data();
			_data.Items = new IRendererFactory[capacity];
		}
		/// <summary>
		/// Sizes the array exactly to the source count, then copies through AddItems. The new list
		/// starts with uniqueness off, so any duplicates in the source are kept.
		/// </summary>
		public RendererFactoryList(RendererFactoryList collection) {
            if (collection == null) throw new BaseArgumentNullException(A.LN.L(243875));
			_data = new Data();
			_data.Items = new IRendererFactory[collection.Count];
			AddItems(collection._data.Items, collection.Count);
		}
		public RendererFactoryList(IRendererFactory[] array) {
            if (array == null) throw new BaseArgumentNullException(A.LN.L(243896));
			_data = new Data();
			_data.Items = new IRendererFactory[array.Length];
			AddItems(array, array.Length);
		}
		public virtual int Capacity {
			get {
			    return _data.Items.Length;
			}
			set {
                // Refuses to shrink below the number of stored items, so no item is dropped.
                if (value < _data.Count) throw new BaseArgumentOutOfRangeException(A.LN.L(243353), value, A.LN.L(243370));
				_data.SetCapacity(value);
			}
		}
		public int Count {
			get { return _data.Count; }
		}
		public virtual bool IsFixedSize {
			get { return false; }
		}
		public virtual bool IsReadOnly {
			get { return false; }
		}
		public bool IsSynchronized {
			get { return false; }
		}
		/// <summary>
		/// Turning the flag on first scans the current items and throws if any reference appears
		/// twice, in which case the flag stays off. Turning it off does no check.
		/// </summary>
		public virtual bool IsUnique {
			get { return _data.IsUnique;  }
			set {
				if (value == _data.IsUnique) return;
				if (value) CheckAllUnique();
				_data.IsUnique = value;
			}
		}
		public virtual IRendererFactory this[int index] {
			get {
                if (index < 0) throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(247295));
                if (index >= _data.Count) throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(247418));
				return _data.Items[index];
			}
			set {
                if (index < 0) throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(247552));
                if (index >= _data.Count) throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(247675));
                // In uniqueness mode the value may equal the one already at this index, but not an
                // item at any other index.
                if (_data.IsUnique) CheckUniqueAt(value, index);
                _data.Items[index] = value;
			}
		}
		/// <summary>
		/// The cast throws InvalidCastException for an object that is not an IRendererFactory; null
		/// passes through.
		/// </summary>
		object IList.this[int index] {
			get { return this[index]; }
			set { this[index] = (IRendererFactory) value; }
		}
		/// <summary>
		/// Returns the shared Data object, so a list and any read-only wrapper over it lock on the
		/// same object.
		/// </summary>
		public object SyncRoot {
			get { return _data; }
		}
		/// <summary>
		/// Returns the index of the new item, which is the count before the increment.
		/// </summary>
		public virtual int Add(IRendererFactory value) {
			if (_data.IsUnique) CheckNotContained(value);
			int c = _data.Count;
			if (c == _data.Items.Length) _data.EnsureCapacity(c+1);
			_data.Items[c] = value;
			return _data.Count++;
		}
		int IList.Add(object value) {
			return Add((IRendererFactory) value);
		}
		public virtual void AddRange(RendererFactoryList collection) {
            if (collection == null) throw new BaseArgumentNullException(A.LN.L(243875));
			AddItems(collection._data.Items, collection.Count);
		}
		public virtual void AddRange(IRendererFactory[] array) {
            if (array == null) throw new BaseArgumentNullException(A.LN.L(243896));
			AddItems(array, array.Length);
		}
		/// <summary>
		/// Searches only the filled part. As with Array.BinarySearch, the items must already be
		/// sorted by the same comparer, and a miss gives the bitwise complement of the insertion
		/// point.
		/// </summary>
		public int BinarySearch(IRendererFactory value, IComparer comparer) {
			return System.Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}
		public int BinarySearch(int index, int count, IRendererFactory value, IComparer comparer) {
            if (index < 0) throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
            if (count < 0) throw new BaseArgumentOutOfRangeException(A.LN.L(243964), count, A.LN.L(243907));
            if (index + count > _data.Count) throw new ArgumentException(A.LN.L(243975));
			return System.Array.BinarySearch(_data.Items, index, count, value, comparer);
		}
		/// <summary>
		/// Sets the used slots to null before resetting the count; the array keeps its length.
		/// </summary>
		public virtual void Clear() {
			if (_data.Count == 0) return;
			System.Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}
		/// <summary>
		/// The copy has a capacity equal to Count, holds the same references and keeps the
		/// uniqueness flag.
		/// </summary>
		public virtual object Clone() {
			var rfcollectiona = new RendererFactoryList(_data.Count);
			System.Array.Copy(_data.Items, 0, rfcollectiona._data.Items, 0, _data.Count);
			rfcollectiona._data.Count = _data.Count;
			rfcollectiona._data.IsUnique = _data.IsUnique;
			return rfcollectiona;
		}
		public bool Contains(IRendererFactory value) {
			return IndexOf(value) >= 0;
		}
		bool IList.Contains(object value) {
			return Contains((IRendererFactory) value);
		}
		public void CopyTo(IRendererFactory[] array) {
			((ICollection) this).CopyTo(array, 0);
		}
		public void CopyTo(IRendererFactory[] array, int arrayIndex) {
			((ICollection) this).CopyTo(array, arrayIndex);
		}
		void ICollection.CopyTo(Array array, int arrayIndex) {
			_data.ValidateCopyTarget(array, arrayIndex);
            System.Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}
		/// <summary>
		/// The enumerator reads the shared Data directly rather than a snapshot of the items.
		/// </summary>
		public IRendererFactoryEnumerator GetEnumerator() {
			return new Enumerator(_data);
		}
		System.Collections.IEnumerator IEnumerable.GetEnumerator() {
			return (System.Collections.IEnumerator) GetEnumerator();
		}
		/// <summary>
		/// Matches by reference with == rather than by Equals. A null value is found by its own
		/// scan for null slots.
		/// </summary>
		public int IndexOf(IRendererFactory value) {
			int c = _data.Count;
			var rfactorya = _data.Items;
			if (value == null) {
				for (int i = 0; i < c; i++) if (rfactorya[i] == null) return i;
				return -1;
			}
			for (int i = 0; i < c; i++) if (value == rfactorya[i]) return i;
			return -1;
		}
		int IList.IndexOf(object value) {
			return IndexOf((IRendererFactory) value);
		}
		/// <summary>
		/// index may equal Count, which appends. Items from index onward move up one slot before
		/// the new value is written; with Count 3 and index 1, slots 1..2 move to 2..3.
		/// </summary>
		public virtual void Insert(int index, IRendererFactory value) {
			int c = _data.Count;
            if (index < 0) throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
            if (index > c) throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(244062));
			if (_data.IsUnique) CheckNotContained(value);
			if (c == _data.Items.Length) _data.EnsureCapacity(c+1);
			if (index < c) System.Array.Copy(_data.Items, index, _data.Items, index+1, c - index);
			_data.Items[index] = value;
			_data.Count++;
		}
		void IList.Insert(int index, object value) {
			Insert(index, (IRendererFactory) value);
		}
		/// <summary>
		/// The wrapper shares the source's Data, so later changes made through the source show
		/// through it.
		/// </summary>
		public static RendererFactoryList ReadOnly(RendererFactoryList collection) {
            if (collection == null) throw new BaseArgumentNullException(A.LN.L(243875));
			return new ReadOnlyList(collection._data);
		}
		public void Remove(IRendererFactory value) {
			int index = IndexOf(value);
            if (index >= 0) RemoveAt(index);
		}
		void IList.Remove(object value) {
			Remove((IRendererFactory) value);
		}
		/// <summary>
		/// Decrements the count first, shifts the later items down one slot and sets the freed last
		/// slot to null. With Count 5 and index 1, the new count is 4, slots 2..4 move to 1..3 and
		/// slot 4 is cleared.
		/// </summary>
		public virtual void RemoveAt(int index) {
            if (index < 0) throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
            if (index >= _data.Count) throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(244121));
			Data d = _data;
			int c;
		    var rfactorya = d.Items;
            int newCount = --d.Count;
		    c = newCount;
			if (index < c) {
                System.Array.Copy(rfactorya, index + 1, rfactorya, index, c - index);
			}
			rfactorya[c] = null;
		}
		/// <summary>
		/// Shifts the tail left over the removed range, then clears the freed slots at the end.
		/// With Count 10, index 2 and count 3, the count becomes 7, slots 5..9 move to 2..6 and
		/// slots 7..9 are cleared.
		/// </summary>
		public virtual void RemoveRange(int index, int count) {
            if (index < 0) throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
            if (count < 0) throw new BaseArgumentOutOfRangeException(A.LN.L(243964), count, A.LN.L(243907));
            if (index + count > _data.Count) throw new ArgumentException(A.LN.L(243975));
			if (count == 0) return;
			_data.Count -= count;
            if (index < _data.Count)
                System.Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			System.Array.Clear(_data.Items, _data.Count, count);
		}
		public virtual void Reverse() {
			if (_data.Count > 1) System.Array.Reverse(_data.Items, 0, _data.Count);
		}
		public virtual void Reverse(int index, int count) {
            if (index < 0) throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
            if (count < 0) throw new BaseArgumentOutOfRangeException(A.LN.L(243964), count, A.LN.L(243907));
            if (index + count > _data.Count) throw new ArgumentException(A.LN.L(243975));
            if (count > 1 && _data.Count > 1) System.Array.Reverse(_data.Items, index, count);
		}
		/// <summary>
		/// With no comparer, Array.Sort relies on each item's IComparable implementation.
		/// </summary>
		public virtual void Sort() {
			if (_data.Count > 1) System.Array.Sort(_data.Items, 0, _data.Count);
		}
		public virtual void Sort(IComparer comparer) {
			if (_data.Count > 1) System.Array.Sort(_data.Items, 0, _data.Count, comparer);
		}
		public virtual void Sort(int index, int count, IComparer comparer) {
            if (index < 0) throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
            if (count < 0) throw new BaseArgumentOutOfRangeException(A.LN.L(243964), count, A.LN.L(243907));
            if (index + count > _data.Count) throw new ArgumentException(A.LN.L(243975));
            if (count > 1 && _data.Count > 1) System.Array.Sort(_data.Items, index, count, comparer);
		}
		public IRendererFactory[] ToArray() {
			var rfactorya = new IRendererFactory[_data.Count];
			System.Array.Copy(_data.Items, rfactorya, _data.Count);
			return rfactorya;
		}
		public virtual void TrimToSize() {
			_data.SetCapacity(_data.Count);
		}
		/// <summary>
		/// Used by the copy constructors and both AddRange overloads. In uniqueness mode each
		/// incoming item is checked against the list and against the earlier items of the same
		/// batch. All checks run before anything is copied, so a rejected batch leaves the list
		/// unchanged. The array grows at most once to fit the whole batch.
		/// </summary>
		private void AddItems(IRendererFactory[] items, int count) {
			if (count == 0) return;
			if (_data.IsUnique) for (int i = 0; i < count; i++) {
				CheckNotContained(items[i]);
				for (int j = 0; j < i; j++) if (items[i] == items[j]) throw new NotSupportedException(A.LN.L(244279));
			}
			if (_data.Count + count > _data.Items.Length) _data.EnsureCapacity(_data.Count + count);
			System.Array.Copy(items, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		}
		/// <summary>
		/// IndexOf returns the first occurrence, so an item whose first occurrence lies before its
		/// own position has an earlier duplicate. Scanning from the end down to index 1 covers
		/// every pair, since index 0 cannot have an earlier one.
		/// </summary>
		private void CheckAllUnique() {
			var rfactorya = _data.Items;
			for (int i = _data.Count - 1; i > 0; i--) {
                if (IndexOf(rfactorya[i]) < i) throw new InvalidOperationException(A.LN.L(244188));
			}
		}
		private void CheckNotContained(IRendererFactory value) {
            if (IndexOf(value) >= 0) throw new NotSupportedException(A.LN.L(244279));
		}
		private void CheckUniqueAt(IRendererFactory value, int position) {
		    int index = IndexOf(value);
			if (index >= 0) {
                if (index != position) throw new NotSupportedException(A.LN.L(244279));
			}
		}


		/// <summary>
		/// Records the count when it is created and again on Reset, and MoveNext throws once the
		/// list's Count differs from it. Changes that keep the count, such as assigning by index or
		/// sorting, are not detected.
		/// </summary>
		[Serializable()]
		private sealed class Enumerator : IRendererFactoryEnumerator, IEnumerator {

			private readonly Data _data;
			private int _count;
			private int _index;

			internal Enumerator(Data data) {
				_data = data;
				_count = data.Count;
				_index = -1;
			}
			public IRendererFactory Current {
			    get {
                    // Throws before the first MoveNext and after MoveNext has returned false.
                    if (_index < 0 || _index >= _data.Count)
                        throw new InvalidOperationException(A.LN.L(250503));
                    return _data.Items[_index];
                }
			}
			object System.Collections.IEnumerator.Current {
				get { return Current; }
			}
			public bool MoveNext() {
                if (_count != _data.Count) throw new InvalidOperationException(A.LN.L(250588));
                // Advances even on the final call, so _index ends at _count and Current then
                // throws.
                return ++_index < _count;
			}
			public void Reset() {
				_count = _data.Count;
				_index = -1;
			}
		}


        /// <summary>
        /// Overrides every mutating member to throw NotSupportedException, while reads go to the
        /// shared Data. Remove throws only when the value is present, because only then does it
        /// reach the overridden RemoveAt.
        /// </summary>
        private sealed class ReadOnlyList : RendererFactoryList {
			public ReadOnlyList(Data data) : base(data) {
			}
			public override int Capacity {
				get { return base.Capacity;	}
				set { throw new NotSupportedException(A.LN.L(250695)); }
			}
			public override bool IsFixedSize {
				get { return true; }
			}
			public override bool IsReadOnly {
				get { return true; }
			}
			public override bool IsUnique {
				get { return base.IsUnique;	}
				set { throw new NotSupportedException(A.LN.L(250695)); }
			}
			public override IRendererFactory this[int index] {
				get { return base[index]; }
				set { throw new NotSupportedException(A.LN.L(250695)); }
			}
			public override int Add(IRendererFactory value) {
                throw new NotSupportedException(A.LN.L(250695));
			}
			public override void AddRange(RendererFactoryList collection) {
                throw new NotSupportedException(A.LN.L(250695));
			}
			public override void AddRange(IRendererFactory[] array) {
                throw new NotSupportedException(A.LN.L(250695));
			}
			public override void Clear() {
                throw new NotSupportedException(A.LN.L(250695));
			}
			/// <summary>
			/// Clones through the base class into a separate list, then wraps that copy, so the
			/// result is read-only and does not share this wrapper's storage.
			/// </summary>
			public override object Clone() {
				return new ReadOnlyList(((RendererFactoryList) base.Clone())._data);
			}
			public override void Insert(int index, IRendererFactory value) {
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
			public override void Sort(IComparer comparer) {
                throw new NotSupportedException(A.LN.L(250695));
			}
			public override void Sort(int index, int count, IComparer comparer) {
                throw new NotSupportedException(A.LN.L(250695));
			}
			public override void TrimToSize() {
                throw new NotSupportedException(A.LN.L(250695));
			}
		}
	}
}
