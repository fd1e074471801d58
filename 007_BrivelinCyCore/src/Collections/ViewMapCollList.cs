/*
 * Keeps IViewMap references in a growable array with list operations, an optional rule that no two
 * entries are equal, and a read-only view. All state sits in one private Data object: the array,
 * the count of used slots at its front, and the uniqueness flag. The list, its enumerators and any
 * ReadOnly wrapper hold the same Data, so a change made through the list is seen by all of them.
 * Mutating methods check their arguments first, run the uniqueness check when IsUnique is set,
 * grow the array through Data.IncDim if needed, and only then shift or copy elements and adjust
 * Count.
 */
using System;
using System.Collections;
using NineRays.Obfuscator;

namespace Brivelin.CyCore.Collections
{
	[Serializable]
    public class ViewMapCollList : IIViewMapCollList, IIViewMapCollection, IList, ICollection, IEnumerable, ICloneable
    {
		/// <summary>
		/// Holds the items, Count and IsUnique; readonly, so the reference shared with enumerators
		/// and read-only wrappers never changes, though its contents do.
		/// </summary>
		[NotObfuscate]
		private readonly Data _data;
		
		/// <summary>
		/// Wraps an existing Data without copying it; ReadOnlyCollList uses this so the wrapper
		/// reads the source list's live state.
		/// </summary>
		private ViewMapCollList(Data data) {
			_data = data;
		}

		/// <summary>
		/// Starts with 16 slots, Count 0 and IsUnique false.
		/// </summary>
		public ViewMapCollList() {
            _data = new Data();
			_data.Items = new IViewMap[16];
		}
		
		/// <summary>
		/// A capacity of 0 is allowed; the first Add then grows the array to DefaultCap (16)
		/// through IncDim.
		/// </summary>
		public ViewMapCollList(int capacity) {
			if (capacity < 0)
				throw new ArgumentOutOfRangeException();
			
            _data = new Data();
			_data.Items = new IViewMap[capacity];
		}

		/// <summary>
		/// Copies only the first Count items of the source into an array sized to fit exactly.
		/// IsUnique is not carried over, so the new list starts non-unique and AddRange runs no
		/// duplicate check.
		/// </summary>
		public ViewMapCollList(ViewMapCollList collection) {
			if (collection == null)
				throw new ArgumentNullException();

            _data = new Data();
			_data.Items = new IViewMap[collection.Count];

			AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// The items are copied, not the array itself, so later changes to the array do not reach
		/// the list.
		/// </summary>
		public ViewMapCollList(IViewMap[] array) {
			if (array == null)
				throw new ArgumentNullException();

            _data = new Data();
			_data.Items = new IViewMap[array.Length];

			AddRange(array, array.Length);
		}
		
		#region Properties

		/// <summary>
		/// Reading gives the array length, not Count. Setting a value below Count throws; SetDim
		/// keeps the first Count items, and setting 0 on an empty list gives 16 slots rather than
		/// 0.
		/// </summary>
		public virtual int Capacity {
			get { return _data.Items.Length; }
			set {
				if (value < _data.Count)
					throw new ArgumentOutOfRangeException();
				_data.SetDim(value);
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
		/// Turning the flag on scans the current items first and throws InvalidOperationException
		/// if any two are equal, leaving the flag off. Turning it off skips the check, and setting
		/// the current value does nothing.
		/// </summary>
		public virtual bool IsUnique {
			get { return _data.IsUnique; }
			set {
				if (value == _data.IsUnique)
					return;

				if (value)
					CheckUnique();

				_data.IsUnique = value;
			}
		}

		public virtual IViewMap this[int index] {
			get {
				if (index < 0) throw new ArgumentOutOfRangeException();
				if (index >= _data.Count) throw new ArgumentOutOfRangeException();
				
				return _data.Items[index];
			}
			// With IsUnique set, an equal item at another index makes this throw, but writing an
			// item equal to the one already at this index is allowed.
			set {
				if (index < 0) throw new ArgumentOutOfRangeException();
				if (index >= _data.Count) throw new ArgumentOutOfRangeException();
				
				if (_data.IsUnique)
					CheckUnique(value, index);

				_data.Items[index] = value;
			}
		}
		
		object IList.this[int index] {
			get { return this[index]; }
			set { this[index] = (IViewMap) value; }
		}

		/// <summary>
		/// Returns the shared Data, so locking on this list and on a ReadOnly wrapper of it takes
		/// the same lock.
		/// </summary>
		public object SyncRoot {
			get { return _data; }
		}

		#endregion

		#region Methods
		
		/// <summary>
		/// Returns the index the item lands at, because the post-increment yields the old Count.
		/// Example: a full 16-slot list grows to 32 slots and the new item goes to index 16.
		/// </summary>
		public virtual int Add(IViewMap value) {
			if (_data.IsUnique)
				CheckUnique(value);
			
			int n = _data.Count;
			if (n == _data.Items.Length)
				_data.IncDim(n + 1);

			_data.Items[n] = value;
			return _data.Count++;
		}
		
		int IList.Add(object value) {
			return Add((IViewMap) value);
		}
		
		public virtual void AddRange(ViewMapCollList collection) {
			if (collection == null)
				throw new ArgumentNullException();

			AddRange(collection._data.Items, collection.Count);
		}
		
		public virtual void AddRange(IViewMap[] array) {
			if (array == null)
				throw new ArgumentNullException();
			
			AddRange(array, array.Length);
		}

		/// <summary>
		/// Array.BinarySearch only gives correct results when the first Count items are sorted by
		/// the same comparer; a miss returns the bitwise complement of the insertion point.
		/// </summary>
		public int BinarySearch(IViewMap value, IComparer comparer) {
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}

		public int BinarySearch(int index, int count, IViewMap value, IComparer comparer) {
			if (index < 0)
				throw new ArgumentOutOfRangeException();
			if (count < 0)
				throw new ArgumentOutOfRangeException();
			// index + count may equal Count, so a range ending at the last item is accepted.
			if (index + count > _data.Count)
				throw new ArgumentException();

			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		public virtual void Clear() {
			if (_data.Count == 0)
				return;
			// Nulls the used slots so the array no longer holds those references; capacity is
			// kept.
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}
		
		/// <summary>
		/// Makes a shallow copy with its own Data and an array sized to Count, sharing the IViewMap
		/// objects themselves; IsUnique is copied too.
		/// </summary>
		public virtual object Clone() {
            ViewMapCollList nL = new ViewMapCollList(_data.Count);

			Array.Copy(_data.Items, 0, nL._data.Items, 0, _data.Count);
			nL._data.Count = _data.Count;
			nL._data.IsUnique = _data.IsUnique;
			
			return nL;
		}
		
		public bool Contains(IViewMap value) {
			return IndexOf(value) >= 0;
		}
		
		bool IList.Contains(object value) {
			return Contains((IViewMap) value);
		}

		public void CopyTo(IViewMap[] array) {
			((ICollection) this).CopyTo(array, 0);
		}

		public void CopyTo(IViewMap[] array, int arrayIndex) {
			((ICollection) this).CopyTo(array, arrayIndex);
		}

		/// <summary>
		/// CheckCopyTo validates the target first; Array.Copy then raises its own exception if the
		/// target's element type cannot hold IViewMap.
		/// </summary>
		void ICollection.CopyTo(Array array, int arrayIndex) {
			_data.CheckCopyTo(array, arrayIndex);
			Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}
		
		/// <summary>
		/// Each enumerator records Count when it is created and throws from MoveNext once Count has
		/// changed.
		/// </summary>
		public IIViewMapEnumerator GetEnumerator() {
			return new Enumerator(_data);
		}

		IEnumerator IEnumerable.GetEnumerator() {
			return (IEnumerator) GetEnumerator();
		}

		/// <summary>
		/// Linear scan of the Count used slots, using value.Equals on the searched item; a null
		/// value matches only null slots. Returns the lowest matching index, or -1 when there is no
		/// match.
		/// </summary>
		public int IndexOf(IViewMap value) {
			int n = _data.Count;
			IViewMap[] Items = _data.Items;

			if (value == null) {
				for (int i = 0; i < n; i++)
					if (Items[i] == null) return i;
				return -1;
			}
			
			for (int i = 0; i < n; i++)
				if (value.Equals(Items[i])) return i;

			return -1;
		}
		
		int IList.IndexOf(object value) {
			return IndexOf((IViewMap) value);
		}
		
		public virtual void Insert(int index, IViewMap value) {
			int n = _data.Count;
			if (index < 0 || index > n)
                throw new ArgumentOutOfRangeException(); 
			// Uniqueness is checked before anything is shifted, so a rejected Insert leaves the
			// list unchanged.
			if (_data.IsUnique)
                CheckUnique(value); 

			if (n == _data.Items.Length)
				_data.IncDim(n + 1);

			// Shifts the tail one slot right; when index equals Count the item is appended and
			// nothing moves.
			if (index < n) Array.Copy(_data.Items, index, _data.Items, index + 1, n - index);
			_data.Items[index] = value;
			
			_data.Count++;
		}
		
		void IList.Insert(int index, object value) {
			Insert(index, (IViewMap) value);
		}

		/// <summary>
		/// The wrapper shares the source's Data: it shows later changes made to the source but
		/// rejects every change made through itself.
		/// </summary>
		public static ViewMapCollList ReadOnly(ViewMapCollList collection) {
			if (collection == null)
				throw new ArgumentNullException();

		    return new ReadOnlyCollList(collection._data);
		}

		/// <summary>
		/// Removes only the first equal item; an item that is not found is ignored.
		/// </summary>
		public void Remove(IViewMap value) {
			int n = IndexOf(value);
			if (n >= 0)
				RemoveAt(n);
		}
		
		void IList.Remove(object value) {
			Remove((IViewMap) value);
		}

		public virtual void RemoveAt(int index) {
			if (index < 0) throw new ArgumentOutOfRangeException();
			if (index >= _data.Count) throw new ArgumentOutOfRangeException();

			// Decrements Count first so n is the index of the last used slot, then shifts the tail
			// left and nulls that slot. Example: Count 5, index 1 gives n=4; items 2..4 move to
			// 1..3 and slot 4 is cleared.
			int n = --_data.Count;
			IViewMap[] Items = _data.Items;
			
			if (index < n) Array.Copy(Items, index + 1, Items, index, n - index);
			Items[n] = null;
		}
		
		public virtual void RemoveRange(int index, int count) {
			if (index < 0)
				throw new ArgumentOutOfRangeException(); 
			if (count < 0)
				throw new ArgumentOutOfRangeException();
			if (index + count > _data.Count)
				throw new ArgumentException(); 

			if (count == 0)
				return;
			
			// Example: Count 10, index 2, count 3. Count becomes 7, items 5..9 move to 2..6, and
			// slots 7..9 are then cleared.
			_data.Count -= count;
			if (index < _data.Count)
				Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			Array.Clear(_data.Items, _data.Count, count);
		}

		public virtual void Reverse() {
			if (_data.Count > 1)
				Array.Reverse(_data.Items, 0, _data.Count);
		}

		public virtual void Reverse(int index, int count) {
			if (index < 0)
				throw new ArgumentOutOfRangeException(); 
			if (count < 0)
				throw new ArgumentOutOfRangeException();
			if (index + count > _data.Count)
				throw new ArgumentException(); 

            if (count > 1 && _data.Count > 1)
                Array.Reverse(_data.Items, index, count);
		}

		/// <summary>
		/// Relies on the items' own comparison; Array.Sort throws InvalidOperationException when
		/// the items cannot be compared.
		/// </summary>
		public virtual void Sort() {
			if (_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count);
		}

		public virtual void Sort(IComparer comparer) {
			if (_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count, comparer);
		}

		public virtual void Sort(int index, int count, IComparer comparer) {
			if (index < 0)
				throw new ArgumentOutOfRangeException(); 
			if (count < 0)
				throw new ArgumentOutOfRangeException();
			if (index + count > _data.Count)
				throw new ArgumentException(); 
			if (count > 1 && _data.Count > 1)
				Array.Sort(_data.Items, index, count, comparer);
		}

		/// <summary>
		/// Returns a new array of exactly Count items, so later changes to the list do not affect
		/// it.
		/// </summary>
		public IViewMap[] ToArray() {
			IViewMap[] nL = new IViewMap[_data.Count];
			Array.Copy(_data.Items, nL, _data.Count);
			return nL;
		}
		
		/// <summary>
		/// On an empty list this leaves 16 slots, since SetDim turns 0 into DefaultCap.
		/// </summary>
		public virtual void TrimToSize() {
			_data.SetDim(_data.Count);
		}
		
		/// <summary>
		/// Shared by the constructors and both public AddRange overloads; only the first count
		/// entries of items are taken, so the array may be longer.
		/// </summary>
		private void AddRange(IViewMap[] items, int count) {
			if (count == 0)
				return;

			// Each incoming item is checked against the items already in the list and against
			// the incoming items before it, and the whole range is checked before anything is
			// added.
			if (_data.IsUnique)
				for (int i = 0; i < count; i++) {
					CheckUnique(items[i]);
					for (int j = 0; j < i; j++)
						if (items[i] == null ? items[j] == null : items[i].Equals(items[j]))
							throw new NotSupportedException();
				}

			// Grows once for the whole range. Example: Count 10 in 16 slots, adding 40: doubling
			// gives 32, which is below 50, so the array becomes 50.
			if (_data.Count + count > _data.Items.Length)
				_data.IncDim(_data.Count + count);

			Array.Copy(items, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		}
		
		/// <summary>
		/// Walks from the last item down to index 1 and fails if IndexOf finds an equal item
		/// earlier; index 0 has nothing before it. The cost grows with the square of Count.
		/// </summary>
		private void CheckUnique() {
			IViewMap[] Items = _data.Items;
			for (int n = _data.Count - 1; n > 0; n--)
				if (IndexOf(Items[n]) < n) 
                    throw new InvalidOperationException(); 
		}
		
		/// <summary>
		/// Any equal item already present rejects the value, including a second null.
		/// </summary>
		private void CheckUnique(IViewMap viewMap) {
			if (IndexOf(viewMap) >= 0) 
                throw new NotSupportedException(); 
		}
		
		private void CheckUnique(IViewMap viewMap, int index) {
			int n = IndexOf(viewMap);
			if (n >= 0)
				if (n != index) 
                    throw new NotSupportedException(); 
		}
		#endregion

		#region Classes

		[Serializable]
        [NotObfuscate]
		private sealed class Data {
			[NotObfuscate]
			public const int DefaultCap = 16;
			
			[NotObfuscate]
			public IViewMap[] Items;
			
			[NotObfuscate]
			public int Count;
			
			[NotObfuscate]
			public bool IsUnique;

			/// <summary>
			/// Accepts index 0 with an empty list even when the target array is empty, where the
			/// index &gt;= array.Length test would otherwise fail. In every other case the index
			/// must lie inside the array and leave room for Count items.
			/// </summary>
			public void CheckCopyTo(Array array, int index) {
				if (array == null)
					throw new ArgumentNullException();
				if (array.Rank > 1)
					throw new ArgumentException();

				if (index == 0 && Count == 0)
					return;

				if (index < 0)
					throw new ArgumentOutOfRangeException();
				if (index >= array.Length)
					throw new ArgumentException();
				if (Count > array.Length - index)
					throw new ArgumentException();
			}
			
			/// <summary>
			/// Grows to at least minimum: twice the current size, or DefaultCap if the array is empty,
			/// whichever is larger than minimum.
			/// </summary>
			public void IncDim(int minimum) {
				int n = Items.Length == 0 ? DefaultCap : Items.Length * 2;
				if (n < minimum)
					n = minimum;
				SetDim(n);
			}
			
			/// <summary>
			/// Returns early when the size is unchanged. Callers must keep capacity &gt;= Count,
			/// because only the first Count items are copied.
			/// </summary>
			public void SetDim(int capacity) {
				if (capacity == Items.Length)
					return;
				if (capacity == 0) {
					Items = new IViewMap[DefaultCap];
					return;
				}

				IViewMap[] newItems = new IViewMap[capacity];
				Array.Copy(Items, newItems, Count);
				Items = newItems;
			}
		}
		
		[Serializable]
		private sealed class Enumerator : IIViewMapEnumerator, IEnumerator {
			[NotObfuscate]
            private readonly Data _data;

			private

			int _count;
			
			private

			int _index;

			internal Enumerator(Data data) {
				_data = data;
				_count = data.Count;
				_index = -1;
			}
			
			public IViewMap Current {
				get {
					if (_index < 0 || _index >= _data.Count)
						throw new InvalidOperationException();
					
					return _data.Items[_index];
				}
			}
			
			object IEnumerator.Current {
				get { return Current; }
			}

			public bool MoveNext() {
				if (_count != _data.Count)
					throw new InvalidOperationException();
				
				return ++_index < _count;
			}

			/// <summary>
			/// Re-records Count, so enumeration can restart after the list has changed.
			/// </summary>
			public void Reset() {
				_count = _data.Count;
				_index = -1;
			}
		}

		/// <summary>
		/// Rejects every mutator with NotSupportedException. Reading, searching, copying and
		/// enumerating go to the shared Data of the source list.
		/// </summary>
		private sealed class ReadOnlyCollList : ViewMapCollList {
			public ReadOnlyCollList(Data data) : base(data) {

			}

			public override int Capacity {
				get { return base.Capacity; }
				set { throw new NotSupportedException(); }
			}

			public override bool IsFixedSize {
				get { return true; }
			}

			public override bool IsReadOnly {
				get { return true; }
			}

			public override bool IsUnique {
				get { return base.IsUnique; }
				set { throw new NotSupportedException(); }
			}

			public override IViewMap this[int index] {
				get { return base[index]; }
				set { throw new NotSupportedException(); }
			}
			
			public override int Add(IViewMap value) {
				throw new NotSupportedException();
			}
			
			public override void AddRange(ViewMapCollList collection) {
				throw new NotSupportedException();
			}
			
			public override void AddRange(IViewMap[] array) {
				throw new NotSupportedException();
			}
			
			public override void Clear() {
				throw new NotSupportedException();
			}
			
			public override object Clone() {
				// Copies the data through the base Clone and wraps the copy, so the read-only
				// clone no longer follows the source list.
				return new ReadOnlyCollList(((ViewMapCollList)base.Clone())._data);
			}
			
			public override void Insert(int index, IViewMap value) {
				throw new NotSupportedException();
			}

			public override void RemoveAt(int index) {
				throw new NotSupportedException();
			}

			public override void RemoveRange(int index, int count) {
				throw new NotSupportedException();
			}

			public override void Reverse() {
				throw new NotSupportedException();
			}

			public override void Reverse(int index, int count) {
				throw new NotSupportedException();
			}

			public override void Sort() {
				throw new NotSupportedException();
			}

			public override void Sort(IComparer comparer) {
				throw new NotSupportedException();
			}

			public override void Sort(int index, int count, IComparer comparer) {
				throw new NotSupportedException();
			}
			
			public override void TrimToSize() {
				throw new NotSupportedException();
			}
		}
		#endregion
    }
}
