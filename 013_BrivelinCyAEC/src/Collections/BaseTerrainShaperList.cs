/*
 * Keeps BaseTerrainShaper references in an array that grows by doubling, with the live element
 * count and an optional uniqueness rule held together in one Data object. Every public member
 * reads or writes that Data, and the read-only wrapper from ReadOnly and each enumerator hold the
 * same Data instance, so they see later changes made through the original list. When IsUnique is
 * on, Add, Insert, the indexer setter and AddRange run IndexOf scans first and throw before any
 * slot changes. Untyped IList and ICollection members cast their argument and forward to the
 * virtual typed members, so the wrapper's overrides also catch calls made through IList.
 */
namespace Brivelin.CyAEC.Collections {
	using System;
	using System.Collections;
    using Brivelin.CyAEC.Elements.Terrain;
    using Brivelin.PrilaZo;

    /// <summary>
	/// A collection that stores object of type BaseTerrainShaper.
	/// </summary>
	[Serializable()]
	public class BaseTerrainShaperList : IBaseTerrainShaperList, IList, ICollection, IEnumerable, ICloneable {
		[NineRays.Obfuscator.NotObfuscateAttribute()]
		private readonly Data _data;

		/// <summary>
		/// Used only by the read-only wrapper, which stores the caller's Data reference rather than
		/// a copy.
		/// </summary>
		private BaseTerrainShaperList(Data data) {
			_data = data;
		}

		/// <summary>
		/// Initializes a new instance of BaseTerrainShaperList that is empty and has the default initial capacity.
		/// </summary>
		public BaseTerrainShaperList() {
			_data = new Data();
			// Starts with 16 slots, so the first 16 Adds need no reallocation.
			_data.Items = new BaseTerrainShaper[16];
		}

		/// <summary>
		/// Initializes a new instance of BaseTerrainShaperList that is empty and has the specified initial capacity.
		/// </summary>
		public BaseTerrainShaperList(int capacity) {
			if (capacity < 0)
                throw new BaseArgumentOutOfRangeException(A.PP.L(56488), capacity, A.PP.L(55977));
			_data = new Data();
			// A capacity of 0 gives an empty array; the first Add then grows it to 16 through
			// EnsureCapacity.
			_data.Items = new BaseTerrainShaper[capacity];
		}

		/// <summary>
		/// Initializes a new instance of the BaseTerrainShaperList class containing elements copied from an existing BaseTerrainShaperList.
		/// </summary>
		public BaseTerrainShaperList(BaseTerrainShaperList collection) {
			if (collection == null)
				throw new BaseArgumentNullException(A.PP.L(56101));
			_data = new Data();
			// The array is sized to the source's exact count, so the copy below never needs to
			// grow it; an empty source leaves a zero-length array.
			_data.Items = new BaseTerrainShaper[collection.Count];
			// Only the first Count slots of the source's backing array are read, so its spare
			// capacity is never copied.
			SafelyAddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Initializes a new instance of the BaseTerrainShaperList class containing elements copied from an array.
		/// </summary>
		public BaseTerrainShaperList(BaseTerrainShaper[] array) {
			if (array == null)
				throw new BaseArgumentNullException(A.PP.L(56122));
			_data = new Data();
			_data.Items = new BaseTerrainShaper[array.Length];
			SafelyAddRange(array, array.Length);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual int Capacity {
			get { return _data.Items.Length; }
			set {
				// Shrinking below the live count would drop elements, so that request is refused.
				if (value < _data.Count)
					throw new BaseArgumentOutOfRangeException(A.PP.L(55884), value, A.PP.L(55901));
				_data.SetCapacity(value);
			}
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public int Count {
			get { return _data.Count; }
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual bool IsFixedSize {
			get { return false; }
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual bool IsReadOnly {
			get { return false; }
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public bool IsSynchronized {
			get { return false; }
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual bool IsUnique {
			get { return _data.IsUnique; }
			set {
				// Setting the same value again skips the duplicate scan.
				if (value == _data.IsUnique)
					return;
				// Turning the rule on first checks the current contents and throws if any element
				// repeats, leaving the flag off; turning it off needs no check.
				if (value)
					SafelyCheckInternalOnInvariant();
				_data.IsUnique = value;
			}
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual BaseTerrainShaper this[int index] {
			get {
				if (index < 0)
					throw new BaseArgumentOutOfRangeException(A.PP.L(55966), index, A.PP.L(55977));
				// Bounds come from Count, not the array length, so spare slots past Count can't be
				// read or written.
				if (index >= _data.Count)
					throw new BaseArgumentOutOfRangeException(A.PP.L(55966), index, A.PP.L(56034));
				return _data.Items[index];
			}
			set {
				if (index < 0)
					throw new BaseArgumentOutOfRangeException(A.PP.L(55966), index, A.PP.L(55977));
				if (index >= _data.Count)
					throw new BaseArgumentOutOfRangeException(A.PP.L(55966), index, A.PP.L(56034));
				// Writing a value that already sits at this same index is allowed; it throws only
				// if the value appears at another index.
				if (_data.IsUnique)
					SafelyCheckForInvariant(value, index);
				_data.Items[index] = value;
			}
		}
		object IList.this[int index] {
			get { return this[index]; }
			// A value of another type fails the cast with an InvalidCastException; null passes
			// through.
			set { this[index] = (BaseTerrainShaper)value; }
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public object SyncRoot {
			// Returns the shared Data, so a list and its read-only view lock on the same object.
			get { return _data; }
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual int Add(BaseTerrainShaper value) {
			if (_data.IsUnique)
				SafelyCheckForInvariant(value);
			int count = _data.Count;
			// Grows only when every slot is used; with 16 slots full, EnsureCapacity(17) doubles
			// to 32.
			if (count == _data.Items.Length)
				_data.EnsureCapacity(count + 1);
			_data.Items[count] = value;
			// Returns the index of the new element: with 3 items the value goes to slot 3, 3 is
			// returned and Count becomes 4.
			return _data.Count++;
		}
		int IList.Add(object value) {
			return Add((BaseTerrainShaper)value);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual void AddRange(BaseTerrainShaperList collection) {
			if (collection == null)
				throw new BaseArgumentNullException(A.PP.L(56101));
			SafelyAddRange(collection._data.Items, collection.Count);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual void AddRange(BaseTerrainShaper[] array) {
			if (array == null)
				throw new BaseArgumentNullException(A.PP.L(56122));
			SafelyAddRange(array, array.Length);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public int BinarySearch(BaseTerrainShaper value, IComparer comparer) {
			// Searches only the live range; like Array.BinarySearch, it expects that range sorted
			// by the same comparer and returns a negative number when the value is absent.
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public int BinarySearch(int index, int count, BaseTerrainShaper value, IComparer comparer) {
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(A.PP.L(55966), index, A.PP.L(55977));
			if (count < 0)
				throw new BaseArgumentOutOfRangeException(A.PP.L(56133), count, A.PP.L(55977));
			// The range must end within the live elements: with Count 5, index 3 and count 3 reach
			// slot 6 and are refused.
			if (index + count > _data.Count)
				throw new ArgumentException(A.PP.L(56144));
			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual void Clear() {
			if (_data.Count == 0)
				return;
			// Nulls the used slots so the list no longer holds the references; capacity is kept.
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual object Clone() {
			// Shallow copy: the clone holds the same element references and the same IsUnique
			// setting, in an array sized exactly to Count.
			var clone = new BaseTerrainShaperList(_data.Count);
			Array.Copy(_data.Items, 0, clone._data.Items, 0, _data.Count);
			clone._data.Count = _data.Count;
			clone._data.IsUnique = _data.IsUnique;
			return clone;
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public bool Contains(BaseTerrainShaper value) {
			return IndexOf(value) >= 0;
		}
		bool IList.Contains(object value) {
			return Contains((BaseTerrainShaper)value);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public BaseTerrainShaperList Copy() {
			// Deep copy: each non-null element is cloned with its own Clone method, and nulls stay
			// null. The copy starts with IsUnique false, and the method is not virtual, so a
			// read-only view also returns a writable list.
			var count = _data.Count;
			var clone = new BaseTerrainShaperList(count);
			var thisItems = _data.Items;
			var cloneItems = clone._data.Items;
			for (var i = 0; i < count; i++) {
				if (thisItems[i] != null)
					cloneItems[i] = (BaseTerrainShaper)thisItems[i].Clone();
			}
			clone._data.Count = count;
			return clone;
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public void CopyTo(BaseTerrainShaper[] array) {
			((ICollection)this).CopyTo(array, 0);
		}
		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public void CopyTo(BaseTerrainShaper[] array, int arrayIndex) {
			((ICollection)this).CopyTo(array, arrayIndex);
		}
		void ICollection.CopyTo(Array array, int arrayIndex) {
			// Validates the target first, so a failing check leaves the target array untouched.
			_data.VerifyValues(array, arrayIndex);
			Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public IBaseTerrainShaperEnumerator GetEnumerator() {
			// The enumerator shares Data and records the current Count, which MoveNext compares on
			// each step.
			return new Enumerator(_data);
		}
		IEnumerator IEnumerable.GetEnumerator() {
			return (IEnumerator)GetEnumerator();
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public int IndexOf(BaseTerrainShaper value) {
			var count = _data.Count;
			var values = _data.Items;
			// Null is handled on its own path, so a null entry can be found and removed.
			if (value == null) {
				for (var i = 0; i < count; i++) {
					if (values[i] == null)
						return i;
				}
				return -1;						
			}
			for (var i = 0; i < count; i++) {
				// Matches use BaseTerrainShaper's == operator and return the first index found.
				if (value == values[i])
					return i;
			}
			return -1;
		}
		int IList.IndexOf(object value) {
			return IndexOf((BaseTerrainShaper)value);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual void Insert(int index, BaseTerrainShaper value) {
			var count = _data.Count;
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(A.PP.L(55966), index, A.PP.L(55977));
			// Index may equal Count, which appends at the end.
			if (index > count)
				throw new BaseArgumentOutOfRangeException(A.PP.L(55966), index, A.PP.L(56231));
			if (_data.IsUnique)
				SafelyCheckForInvariant(value);
			if (count == _data.Items.Length)
				_data.EnsureCapacity(count + 1);
			// Shifts the tail right by one: with 4 items and index 1, slots 1–3 move to 2–4 before
			// the value lands in slot 1.
			if (index < count)
				Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
			_data.Items[index] = value;
			_data.Count++;
		}
		void IList.Insert(int index, object value) {
			Insert(index, (BaseTerrainShaper)value);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public static BaseTerrainShaperList ReadOnly(BaseTerrainShaperList collection) {
			if (collection == null)
				throw new BaseArgumentNullException(A.PP.L(56101));
			// The wrapper shares this list's Data, so later changes to the original show through
			// it while its own mutators throw.
			return new ReadOnlyBaseTerrainShaperList(collection._data);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public void Remove(BaseTerrainShaper value) {
			var index = IndexOf(value);
			// An absent value is ignored rather than reported.
			if (index >= 0)
				RemoveAt(index);
		}
		void IList.Remove(object value) {
			Remove((BaseTerrainShaper)value);
		}
		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual void RemoveAt(int index) {
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(A.PP.L(55966), index, A.PP.L(55977));
			if (index >= _data.Count)
				throw new BaseArgumentOutOfRangeException(A.PP.L(55966), index, A.PP.L(56034));
			var data = _data;
			// Count is lowered first, so it now equals the index of the last element being
			// vacated.
			var count = --data.Count;
			var items = _data.Items;
			// With 5 items and index 1, Count becomes 4 and slots 2–4 move to 1–3; removing the
			// last item needs no copy.
			if (index < count)				
				Array.Copy(items, index + 1, items, index, count - index);
			// Clears the freed last slot so it no longer holds a reference.
			items[count] = null;
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual void RemoveRange(int index, int count) {
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(A.PP.L(55966), index, A.PP.L(55977));
			if (count < 0)
				throw new BaseArgumentOutOfRangeException(A.PP.L(56133), count, A.PP.L(55977));
			if (index + count > _data.Count)
				throw new ArgumentException(A.PP.L(56144));
			if (count == 0)
				return;
			// With 6 items, index 1 and count 2, Count becomes 4, slots 3–5 move to 1–3, and slots
			// 4–5 are cleared below.
			_data.Count -= count;
			if (index < _data.Count) {
				Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			}
			Array.Clear(_data.Items, _data.Count, count);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual void Reverse() {
			if (_data.Count > 1)
				Array.Reverse(_data.Items, 0, _data.Count);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual void Reverse(int index, int count) {
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(A.PP.L(55966), index, A.PP.L(55977));
			if (count < 0)
				throw new BaseArgumentOutOfRangeException(A.PP.L(56133), count, A.PP.L(55977));
			if (index + count > _data.Count)
				throw new ArgumentException(A.PP.L(56144));
			// Ranges of zero or one element are already in order, so no work is done.
			if (count > 1 && _data.Count > 1)
				Array.Reverse(_data.Items, index, count);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual void Sort() {
			// With no comparer, Array.Sort needs the elements to implement IComparable.
			if (_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual void Sort(IComparer comparer) {
			if (_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count, comparer);
		}
		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual void Sort(int index, int count, IComparer comparer) {
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(A.PP.L(55966), index, A.PP.L(55977));
			if (count < 0)
				throw new BaseArgumentOutOfRangeException(A.PP.L(56133), count, A.PP.L(55977));
			if (index + count > _data.Count)
				throw new ArgumentException(A.PP.L(56144));
			if (count > 1 && _data.Count > 1)
				Array.Sort(_data.Items, index, count, comparer);
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public BaseTerrainShaper[] ToArray() {
			var array = new BaseTerrainShaper[_data.Count];
			// The result is sized to Count, so spare capacity never appears in it.
			Array.Copy(_data.Items, array, _data.Count);
			return array;
		}

		/// <inheritdoc cref="IBaseTerrainShaperCollection"/>
		public virtual void TrimToSize() {
			// Shrinks the array to the live count; see SetCapacity for the empty-list case.
			_data.SetCapacity(_data.Count);
		}

		// Preventing the invariant hole
		private void SafelyAddRange(BaseTerrainShaper[] array, int count) {
			if (count == 0)
				return;
			// Every incoming value is checked against the current contents and against the earlier
			// incoming values, all before anything is copied, so a duplicate leaves the list
			// unchanged.
			if (_data.IsUnique) {
				for (var i = 0; i < count; i++) {
					SafelyCheckForInvariant(array[i]);
					for (var j = 0; j < i; j++)
						if (array[i] == array[j])
							throw new NotSupportedException(A.PP.L(56381));
				}
			}
			// Grows once for the whole batch: adding 40 to a list holding 10 in 16 slots asks for
			// 50, and since doubling gives only 32, 50 is used.
			if (_data.Count + count > _data.Items.Length)
				_data.EnsureCapacity(_data.Count + count);
			Array.Copy(array, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		}

		private void SafelyCheckInternalOnInvariant() {
			var items = _data.Items;
			// IndexOf returns the first match, so a result below i means the element also appears
			// earlier: for [a, b, a], i = 2 finds a at 0 and throws.
			for (var i = _data.Count - 1; i > 0; i--) {
				if (IndexOf(items[i]) < i)
					throw new InvalidOperationException(A.PP.L(56290));
			}
		}

		private void SafelyCheckForInvariant(BaseTerrainShaper value) {
			// Used when adding a new value, where any existing match is a duplicate, including a
			// second null.
			if (IndexOf(value) >= 0)
				throw new NotSupportedException(A.PP.L(56381));
		}

		private void SafelyCheckForInvariant(BaseTerrainShaper value, int index) {
			var oldIndex = IndexOf(value);
			if (oldIndex >= 0) {
				if (oldIndex != index)
					throw new NotSupportedException(A.PP.L(56381));
			}
		}

		[Serializable()]
		[NineRays.Obfuscator.NotObfuscateAttribute()]
		private sealed class Data {
			[NineRays.Obfuscator.NotObfuscateAttribute()]
			public const int DefaultCapacity = 16;
			[NineRays.Obfuscator.NotObfuscateAttribute()]
			public BaseTerrainShaper[] Items;
			[NineRays.Obfuscator.NotObfuscateAttribute()]
			public int Count;
			[NineRays.Obfuscator.NotObfuscateAttribute()]
			public bool IsUnique;

			public Data() {
			}

			/// <summary>
			/// Shared by the CopyTo overloads to check the target array before Array.Copy.
			/// </summary>
			public void VerifyValues(Array array, int arrayIndex) {
				if (array == null)
					throw new BaseArgumentNullException(A.PP.L(56122));
				if (array.Rank > 1)
					throw new ArgumentException(A.PP.L(88004), A.PP.L(56122));
				// An empty list copied at index 0 is accepted even when the target array has no
				// elements.
				if (arrayIndex == 0 && Count == 0)
					return;
				if (arrayIndex < 0)
					throw new BaseArgumentOutOfRangeException(A.PP.L(88077), arrayIndex, A.PP.L(55977));
				if (arrayIndex >= array.Length)
					throw new ArgumentException(A.PP.L(88098), A.PP.L(88077));
				// The live elements must fit after arrayIndex: with Count 3, a target of length 5
				// and arrayIndex 3, only 2 slots remain, so this throws.
				if (Count > array.Length - arrayIndex)
					throw new ArgumentException(A.PP.L(88179), A.PP.L(56122));
			}

			public void EnsureCapacity(int min) {
				// An empty array grows to 16; otherwise its length doubles, and the requested
				// minimum wins if it is larger.
				int num = Items.Length == 0 ? 16 : Items.Length * 2;
				if (num < min) {
					num = min;
				}
				SetCapacity(num);
			}

			public void SetCapacity(int value) {
				if (value == Items.Length)
					return;
				// A request for zero slots allocates 16 instead, unless the array already has
				// length 0, which the check above returns early for.
				if (value == 0)
					Items = new BaseTerrainShaper[16];
				else {
					var newItems = new BaseTerrainShaper[value];
					// Only the live elements are moved, so callers must keep the new size at or
					// above Count.
					Array.Copy(Items, newItems, Count);
					Items = newItems;
				}
			}
		}

		private sealed class ReadOnlyBaseTerrainShaperList : BaseTerrainShaperList {
			public ReadOnlyBaseTerrainShaperList(Data data) : base(data) {}

			public override int Capacity {
				get { return base.Capacity; }
				set { throw new NotSupportedException(A.PP.L(88478)); }
			}

			public override bool IsFixedSize {
				get { return true; }
			}

			public override bool IsReadOnly {
				get { return true; }
			}

			public override bool IsUnique {
				get { return base.IsUnique; }
				set { throw new NotSupportedException(A.PP.L(88478)); }
			}

			public override BaseTerrainShaper this[int index] {
				get { return base[index]; }
				set { throw new NotSupportedException(A.PP.L(88478)); }
			}

			public override int Add(BaseTerrainShaper value) {
				throw new NotSupportedException(A.PP.L(88478));
			}

			public override void AddRange(BaseTerrainShaperList collection) {
				throw new NotSupportedException(A.PP.L(88478));
			}

			public override void AddRange(BaseTerrainShaper[] array) {
				throw new NotSupportedException(A.PP.L(88478));
			}

			public override void Clear() {
				throw new NotSupportedException(A.PP.L(88478));
			}

			public override object Clone() {
				// Clones the shared data into a new Data and wraps that, so the clone is read-only
				// but no longer follows the original list.
				return new ReadOnlyBaseTerrainShaperList(((BaseTerrainShaperList)base.Clone())._data);
			}
			public override void Insert(int index, BaseTerrainShaper value) {
				throw new NotSupportedException(A.PP.L(88478));
			}

			public override void RemoveAt(int index) {
				throw new NotSupportedException(A.PP.L(88478));
			}

			public override void RemoveRange(int index, int count) {
				throw new NotSupportedException(A.PP.L(88478));
			}

			public override void Reverse() {
				throw new NotSupportedException(A.PP.L(88478));
			}

			public override void Reverse(int index, int count) {
				throw new NotSupportedException(A.PP.L(88478));
			}

			public override void Sort() {
				throw new NotSupportedException(A.PP.L(88478));
			}

			public override void Sort(IComparer comparer) {
				throw new NotSupportedException(A.PP.L(88478));
			}

			public override void Sort(int index, int count, IComparer comparer) {
				throw new NotSupportedException(A.PP.L(88478));
			}

			public override void TrimToSize() {
				throw new NotSupportedException(A.PP.L(88478));
			}
		}

		[Serializable()]
		private sealed class Enumerator : IBaseTerrainShaperEnumerator, IEnumerator {
			private readonly Data _data;
			private int _count;
			private int _index;

			internal Enumerator(Data data) {
				_data = data;
				// The count is taken at construction, so MoveNext can detect adds and removes made
				// while enumerating.
				_count = data.Count;
				_index = -1;
			}

			public BaseTerrainShaper Current {
				get {
					// Checked against the live Count, so reading Current before the first MoveNext
					// or after the end throws.
					if (_index < 0 || _index >= _data.Count)
						throw new InvalidOperationException(A.PP.L(88286));
					return _data.Items[_index];
				}
			}

			object IEnumerator.Current {
				get { return Current; }
			}

			public bool MoveNext() {
				// Only a change in Count is caught; replacing, sorting or reversing elements
				// during enumeration keeps the same count and is not detected.
				if (_count != _data.Count)
					throw new InvalidOperationException(A.PP.L(88371));
				// The index is advanced before the compare, so after the last element it stays at
				// the count and Current then throws.
				return ++_index < _count;
			}

			public void Reset() {
				// Resetting picks up the current Count, so enumeration can restart after the list
				// has changed.
				_count = _data.Count;
				_index = -1;
			}
		}
	}
}
