/*
 * Supplies the element access, mutation, search, ordering and copying members of WallFacePolyList,
 * all working on the shared Data array and count, plus a read-only wrapper. Mutators check ranges
 * against Count, run the duplicate checks when IsUnique is set, grow the array through
 * EnsureCapacity and null out vacated slots. The nongeneric IList members cast their object
 * arguments and forward to the typed ones. ReadOnly wraps the same Data in a subclass whose
 * overridden mutators throw NotSupportedException, so the wrapper shows later changes made through
 * the original list.
 */
#define Brivelin_CyAEC_Elements_Wall_WallFacePoly

using System;
using System.Collections;
using Brivelin.CyAEC.Collections;

namespace Brivelin.CyAEC.Collections {
	partial class WallFacePolyList {
		#region Item
		/// <summary>
		/// Bounds are checked against Count, not the array length, so spare slots are never
		/// reachable.
		/// </summary>
		public virtual Brivelin.CyAEC.Elements.Wall.WallFacePoly this[int index] {
			get {
				if (index < 0)
					throw new ArgumentOutOfRangeException("index", index, "index is less then zero");
				if (index >= _data.Count)
					throw new ArgumentOutOfRangeException("index", index, "index is equal to or greater then Count");
				
				return _data.Items[index];
			}
			set {
				if (index < 0)
					throw new ArgumentOutOfRangeException("index", index, "index is less then zero");
				if (index >= _data.Count)
					throw new ArgumentOutOfRangeException("index", index, "index is equal to or greater then Count");
				// The index is passed so that, under IsUnique, replacing an item with itself or an
				// equal one is allowed.
				if (_data.IsUnique)
					Debug_VerifyUnique(value, index);
				
				_data.Items[index] = value;
			}
		}

		object IList.this[int index] {
			get {
				return this[index];
			}
			set {
				// A value that is not a WallFacePoly fails the cast with InvalidCastException
				// before reaching the typed setter.
				this[index] = (Brivelin.CyAEC.Elements.Wall.WallFacePoly)value;
			}
		}
		#endregion

		#region SyncRoot
		/// <summary>
		/// Returns the shared Data, so a read-only wrapper and the list it wraps lock on the same
		/// object.
		/// </summary>
		public object SyncRoot {
			get {
				return _data;
			}
		}
		#endregion
		
		#region Add
		/// <summary>
		/// Returns the index where the item was stored, because the post-increment yields the old
		/// Count; for example, the first item returns 0.
		/// </summary>
		public virtual int Add(Brivelin.CyAEC.Elements.Wall.WallFacePoly value) {
			if (_data.IsUnique)
				Debug_VerifyUnique(value);
			
			int n = _data.Count;
			// Grows only when every slot is already in use.
			if (n == _data.Items.Length)
				_data.EnsureCapacity(n + 1);
			_data.Items[n] = value;
			
			return _data.Count++;
		}
		
		int IList.Add(object value) {
			return Add((Brivelin.CyAEC.Elements.Wall.WallFacePoly)value);
		}
		#endregion
		
		#region AddRange
		public virtual void AddRange(WallFacePolyList collection) {
			if (collection == null)
				throw new ArgumentNullException("collection");
			AddRange(collection._data.Items, collection.Count);
		}
		
		public virtual void AddRange(Brivelin.CyAEC.Elements.Wall.WallFacePoly[] array) {
			if (array == null)
				throw new ArgumentNullException("array");
			AddRange(array, array.Length);
		}
		#endregion
		
		#region BinarySearch
		/// <summary>
		/// Searches only the first Count items. The result follows Array.BinarySearch: the items
		/// must already be in the comparer's order, and a miss returns the bitwise complement of
		/// the insertion point.
		/// </summary>
		public int BinarySearch(Brivelin.CyAEC.Elements.Wall.WallFacePoly value, IComparer comparer) {
			return System.Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}
		
		public int BinarySearch(int index, int count, Brivelin.CyAEC.Elements.Wall.WallFacePoly value, IComparer comparer) {
			if (index < 0)
				throw new ArgumentOutOfRangeException("index", index, "index is less then zero");
			if (count < 0)
				throw new ArgumentOutOfRangeException("count", count, "count is less then zero");
			if (index + count > _data.Count)
				throw new ArgumentException("index and count do not denote a valid range of elements");
			return System.Array.BinarySearch(_data.Items, index, count, value, comparer);
		}
		#endregion
		
		#region Clear
		/// <summary>
		/// Nulls out the used slots so the array holds no stale references. Capacity is kept.
		/// </summary>
		public virtual void Clear() {
			if (_data.Count == 0)
				return;
			System.Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}
		#endregion
		
		#region Clone
		/// <summary>
		/// Makes a shallow copy: the new list holds the same item references and the same IsUnique
		/// flag, with capacity equal to Count.
		/// </summary>
		public virtual object Clone() {
			WallFacePolyList clone = new WallFacePolyList(_data.Count);
			System.Array.Copy(_data.Items, 0, clone._data.Items, 0, _data.Count);
			clone._data.Count = _data.Count;
			clone._data.IsUnique = _data.IsUnique;
			return clone;
		}
		#endregion
		
		#region Contains
		public bool Contains(Brivelin.CyAEC.Elements.Wall.WallFacePoly value) {
			return IndexOf(value) >= 0;
		}
		
		bool IList.Contains(object value) {
			return this.Contains((Brivelin.CyAEC.Elements.Wall.WallFacePoly)value);
		}
		#endregion
		
		#region Copy
		/// <summary>
		/// Makes a deep copy: each non-null item is replaced by its own Clone, nulls stay null, and
		/// IsUnique is left false on the new list.
		/// </summary>
		public WallFacePolyList Copy() {
			int n = _data.Count;
			WallFacePolyList list = new WallFacePolyList(n);
			Brivelin.CyAEC.Elements.Wall.WallFacePoly[] items = _data.Items;
			Brivelin.CyAEC.Elements.Wall.WallFacePoly[] copy = list._data.Items;
			for (int k = 0; k < n; ++k) {
				if (items[k] != null)
					copy[k] = (Brivelin.CyAEC.Elements.Wall.WallFacePoly)items[k].Clone();
			}
			list._data.Count = n;
			return list;
		}
		#endregion
		
		#region CopyTo
		public void CopyTo(Brivelin.CyAEC.Elements.Wall.WallFacePoly[] array) {
			((ICollection)this).CopyTo(array, 0);
		}
		
		public void CopyTo(Brivelin.CyAEC.Elements.Wall.WallFacePoly[] array, int arrayIndex) {
			((ICollection)this).CopyTo(array, arrayIndex);
		}
		
		/// <summary>
		/// Validation runs first, so a bad array or index throws before any element is written.
		/// </summary>
		void ICollection.CopyTo(Array array, int arrayIndex) {
			_data.CheckCopyToParameters(array, arrayIndex);
			System.Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}
		#endregion

		#region GetEnumerator
		/// <summary>
		/// The enumerator reads the shared Data in place rather than a snapshot of the items.
		/// </summary>
		public IWallFacePolyEnumerator GetEnumerator() {
			return new Enumerator(_data);
		}
		
		IEnumerator IEnumerable.GetEnumerator() {
			return (IEnumerator)this.GetEnumerator();
		}
		#endregion
		
		#region IndexOf
		/// <summary>
		/// Returns the first matching index, or -1 if there is none. Nulls are matched by a null
		/// test. Otherwise value.Equals is called on each used slot, so the searched value's type
		/// decides equality.
		/// </summary>
		public int IndexOf(Brivelin.CyAEC.Elements.Wall.WallFacePoly value) {
			int n = _data.Count;
			Brivelin.CyAEC.Elements.Wall.WallFacePoly[] items = _data.Items;
			if (value == null) {
				for (int k = 0; k < n; ++k) {
					if (items[k] == null)
						return k;
				}
				return -1;
			}
			for (int k = 0; k < n; ++k) {
				if (value.Equals(items[k]))
					return k;
			}
			return -1;
		}
		
		int IList.IndexOf(object value) {
			return this.IndexOf((Brivelin.CyAEC.Elements.Wall.WallFacePoly)value);
		}
		#endregion
		
		#region Insert
		/// <summary>
		/// An index equal to Count appends. After any growth, the items from index onward move up
		/// one slot; for example, inserting at 1 in a list of 3 moves slots 1 and 2 to 2 and 3.
		/// </summary>
		public virtual void Insert(int index, Brivelin.CyAEC.Elements.Wall.WallFacePoly value) {
			int size = _data.Count;
			if (index < 0)
				throw new ArgumentOutOfRangeException("index", index, "index is less then zero");
			if (index > size)
				throw new ArgumentOutOfRangeException("index", index, "index is greater then Count");
			
			if (_data.IsUnique)
				Debug_VerifyUnique(value);
			
			if (size == _data.Items.Length)
				_data.EnsureCapacity(size + 1);
			if (index < size)
				System.Array.Copy(_data.Items, index, _data.Items, index + 1, size - index);
			_data.Items[index] = value;
			_data.Count++;
		}
		
		void IList.Insert(int index, object value) {
			this.Insert(index, (Brivelin.CyAEC.Elements.Wall.WallFacePoly)value);
		}
		#endregion
		
		#region Remove
		/// <summary>
		/// Removes only the first equal item and does nothing when none is found.
		/// </summary>
		public void Remove(Brivelin.CyAEC.Elements.Wall.WallFacePoly value) {
			int index = IndexOf(value);
			if (index >= 0)
				RemoveAt(index);
		}
		
		void IList.Remove(object value) {
			this.Remove((Brivelin.CyAEC.Elements.Wall.WallFacePoly)value);
		}
		#endregion
		
		#region RemoveAt
		/// <summary>
		/// Count is decremented first, so n is the new Count. The tail then shifts left one place
		/// and the freed last slot is nulled.
		/// </summary>
		public virtual void RemoveAt(int index) {
			if (index < 0)
				throw new ArgumentOutOfRangeException("index", index, "index is less then zero");
			if (index >= _data.Count)
				throw new ArgumentOutOfRangeException("index", index, "index is equal to or greater then Count");
			
			int n = --_data.Count;
			Brivelin.CyAEC.Elements.Wall.WallFacePoly[] items = _data.Items;
			if (index < n)
				System.Array.Copy(items, index + 1, items, index, n - index);
			items[n] = null;
		}
		#endregion
		
		#region RemoveRange
		/// <summary>
		/// For example, Count 10 with index 2 and count 3 leaves Count 7, moves items 5..9 down to
		/// 2..6 and clears slots 7..9.
		/// </summary>
		public virtual void RemoveRange(int index, int count) {
			if (index < 0)
				throw new ArgumentOutOfRangeException("index", index, "index is less then zero");
			if (count < 0)
				throw new ArgumentOutOfRangeException("count", count, "count is less then zero");
			if (index + count > _data.Count)
				throw new ArgumentException("index and count do not denote a valid range of elements");
			if (count == 0)
				return;
			
			_data.Count -= count;
			if (index < _data.Count)
				System.Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			System.Array.Clear(_data.Items, _data.Count, count);
		}
		#endregion
		
		#region Reverse
		public virtual void Reverse() {
			if (_data.Count > 1)
				System.Array.Reverse(_data.Items, 0, _data.Count);
		}
		
		public virtual void Reverse(int index, int count) {
			if (index < 0)
				throw new ArgumentOutOfRangeException("index", index, "index is less then zero");
			if (count < 0)
				throw new ArgumentOutOfRangeException("count", count, "count is less then zero");
			if (index + count > _data.Count)
				throw new ArgumentException("index and count do not denote a valid range of elements");
			if (count > 1 && _data.Count > 1)
				System.Array.Reverse(_data.Items, index, count);
		}
		#endregion
		
		#region Sort
		/// <summary>
		/// Uses the default comparer, so the items must be comparable for the sort to succeed. An
		/// empty or single-item list is left alone.
		/// </summary>
		public virtual void Sort() {
			if (_data.Count > 1)
				System.Array.Sort<Brivelin.CyAEC.Elements.Wall.WallFacePoly>(_data.Items, 0, _data.Count);
		}
		
		public virtual void Sort(IComparer comparer) {
			if (_data.Count > 1)
				System.Array.Sort(_data.Items, 0, _data.Count, comparer);
		}
		
		public virtual void Sort(int index, int count, IComparer comparer) {
			if (index < 0)
				throw new ArgumentOutOfRangeException("index", index, "index is less then zero");
			if (count < 0)
				throw new ArgumentOutOfRangeException("count", count, "count is less then zero");
			if (index + count > _data.Count)
				throw new ArgumentException("index and count do not denote a valid range of elements");
			if (count > 1 && _data.Count > 1)
				System.Array.Sort(_data.Items, index, count, comparer);
		}
		#endregion
		
		#region ToArray
		/// <summary>
		/// The result has exactly Count elements and is separate from the backing array, though it
		/// holds the same item references.
		/// </summary>
		public Brivelin.CyAEC.Elements.Wall.WallFacePoly[] ToArray() {
			Brivelin.CyAEC.Elements.Wall.WallFacePoly[] array = new Brivelin.CyAEC.Elements.Wall.WallFacePoly [_data.Count];
			System.Array.Copy(_data.Items, array, _data.Count);
			return array;
		}
		#endregion
		
		#region TrimToSize
		/// <summary>
		/// Shrinks capacity to Count. An empty list ends up with DefaultCapacity slots unless its
		/// array is already zero-length.
		/// </summary>
		public virtual void TrimToSize() {
			_data.Realloc(_data.Count);
		}
		#endregion
		
		#region ReadOnly
		/// <summary>
		/// The wrapper shares the Data of collection, so it is a live read-only view, not a copy.
		/// </summary>
		public static WallFacePolyList ReadOnly(WallFacePolyList collection) {
			if (collection == null)
				throw new ArgumentNullException("collection");
			return new ReadOnlyWallFacePolyList(collection._data);
		}
		
		/// <summary>
		/// Each virtual mutator is overridden to throw. Remove throws once it finds an item and
		/// reaches the overridden RemoveAt, and the IList members reach these overrides through the
		/// typed ones.
		/// </summary>
		private sealed class ReadOnlyWallFacePolyList : WallFacePolyList {
			public ReadOnlyWallFacePolyList(Data data) : base(data) {
			}
			
			#region Capacity
			public override int Capacity {
				get {
					return base.Capacity;
				}
				set {
					throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
				}
			}
			#endregion
			
			#region IsFixedSize
			public override bool IsFixedSize {
				get {
					return true;
				}
			}
			#endregion
			
			#region IsReadOnly
			public override bool IsReadOnly {
				get {
					return true;
				}
			}
			#endregion
			
			#region IsUnique
			public override bool IsUnique {
				get {
					return base.IsUnique;
				}
				set {
					throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
				}
			}
			#endregion
			
			#region Item
			public override Brivelin.CyAEC.Elements.Wall.WallFacePoly this[int index] {
				get {
					return base[index];
				}
				set {
					throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
				}
			}
			#endregion
			
			#region Add
			public override int Add(Brivelin.CyAEC.Elements.Wall.WallFacePoly value) {
				throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
			}
			#endregion
			
			#region AddRange
			public override void AddRange(WallFacePolyList collection) {
				throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
			}
			
			public override void AddRange(Brivelin.CyAEC.Elements.Wall.WallFacePoly[] array) {
				throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
			}
			#endregion
			
			#region Clear
			public override void Clear() {
				throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
			}
			#endregion
			
			#region Clone
			/// <summary>
			/// Clones the underlying data and wraps the result, giving a separate list that is
			/// still read-only.
			/// </summary>
			public override object Clone() {
				return new ReadOnlyWallFacePolyList(((WallFacePolyList)base.Clone())._data);
			}
			#endregion
			
			#region Insert
			public override void Insert(int index, Brivelin.CyAEC.Elements.Wall.WallFacePoly value) {
				throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
			}
			#endregion
			
			#region RemoveAt
			public override void RemoveAt(int index) {
				throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
			}
			#endregion
			
			#region RemoveRange
			public override void RemoveRange(int index, int count) {
				throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
			}
			#endregion
			
			#region Reverse
			public override void Reverse() {
				throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
			}
			
			public override void Reverse(int index, int count) {
				throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
			}
			#endregion
			
			#region Sort
			public override void Sort() {
				throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
			}
			
			public override void Sort(IComparer comparer) {
				throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
			}
			
			public override void Sort(int index, int count, IComparer comparer) {
				throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
			}
			#endregion
			
			#region TrimToSize
			public override void TrimToSize() {
				throw new NotSupportedException("CyAEC.WallFacePolyList is read-only");
			}
			#endregion
		}
		#endregion
	}
}
