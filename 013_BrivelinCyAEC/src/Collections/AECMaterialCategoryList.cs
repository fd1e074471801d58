/*
 * A growable array of AECMaterialCategory references with duplicates allowed, plus an optional
 * uniqueness mode that rejects adding an item already present. All state lives in one Data object
 * that the list, its read-only wrappers and its enumerators share, so a change made through the
 * original list shows up in each of them. Equality everywhere is reference identity, through
 * IndexOf. Storage grows by doubling from DefaultCapacity, and slots at or past Count are reset to
 * null by the removal methods.
 */
using System;
using System.Collections;
using Brivelin.CyAEC.Materials;
namespace Brivelin.CyAEC.Collections
{
	/// <summary>
	/// Represents a strongly typed list of <see cref="AECMaterialCategory" /> that allows duplicate elements.
	/// </summary>
	[Serializable]
	public class AECMaterialCategoryList : IAECMaterialCategoryList, IAECMaterialCategoryCollection, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable, System.ICloneable
	{
#region Class Data
		/// <summary>
		/// Holds the backing array, the used length and the uniqueness flag in one object. A
		/// read-only wrapper can then point at the same storage as its source, and an enumerator
		/// can watch Count for changes.
		/// </summary>
		[Serializable]
		[NineRays.Obfuscator.NotObfuscate]
		private sealed class Data
		{
			/// <summary>
			/// Used both as the first growth step for an empty backing array and as the size that
			/// SetCapacity(0) falls back to.
			/// </summary>
			[NineRays.Obfuscator.NotObfuscate]
			public const int DefaultCapacity = 16;
			[NineRays.Obfuscator.NotObfuscate]
			public AECMaterialCategory[] Items;
			[NineRays.Obfuscator.NotObfuscate]
			public int Count;
			[NineRays.Obfuscator.NotObfuscate]
			public bool IsUnique;
			public Data()
			{
			}
			/// <summary>
			/// Checks run in a fixed order: null, then rank, then an early exit, then index range,
			/// then space. The early exit lets an empty list copy to index 0 of a zero-length
			/// array; without it, the check that arrayIndex is below array.Length would throw.
			/// </summary>
			public void CheckCopyTo(System.Array array, int arrayIndex)
			{
				if (array == null)
					throw new CyUtil.BaseArgumentNullException("array");
				if (array.Rank > 1)
					throw new System.ArgumentException(Brivelin.CyLLComponentsStringResources.StrID0004, "array");
				if (arrayIndex == 0 && this.Count == 0)
					return;
				if (arrayIndex < 0)
					throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0083, arrayIndex, Brivelin.CyLLComponentsStringResources.ExMessage_PositiveNumberRequired);
				if (arrayIndex >= array.Length)
					throw new System.ArgumentException(Brivelin.CyLLComponentsStringResources.StrID0084, Brivelin.CyLLComponentsStringResources.StrID0083);
				if (this.Count > array.Length - arrayIndex)
					throw new System.ArgumentException(Brivelin.CyLLComponentsStringResources.StrID0005, "array");
			}
			/// <summary>
			/// Doubles the current length, or starts at 16 when it is zero, and takes the requested
			/// size if that is larger. Example: length 16 and a request for 17 gives 32; length 16
			/// with Count 10 and 40 incoming items requests 50, and since 32 &lt; 50 the result is
			/// 50.
			/// </summary>
			public void EnsureCapacity(int capacity)
			{
				int length = this.Items.Length == 0 ? DefaultCapacity : this.Items.Length * 2;
				if (length < capacity)
					length = capacity;
				SetCapacity(length);
			}
			/// <summary>
			/// Copies only the first Count slots, so callers must not pass less than Count; the
			/// Capacity setter checks this and TrimToSize passes Count itself. A request for zero
			/// allocates 16 slots instead of an empty array.
			/// </summary>
			public void SetCapacity(int capacity)
			{
				if (capacity == this.Items.Length)
					return;
				if (capacity == 0)
				{
					this.Items = new AECMaterialCategory[DefaultCapacity];
					return;
				}
				AECMaterialCategory[] array = new AECMaterialCategory[capacity];
				System.Array.Copy(this.Items, array, this.Count);
				this.Items = array;
			}
		}
#endregion
#region Class Enumerator
		/// <summary>
		/// Records Count when created or reset and compares it on each MoveNext. Only changes that
		/// alter Count are detected; overwriting an element, sorting or reversing does not make
		/// MoveNext throw.
		/// </summary>
		[Serializable]
		private sealed class Enumerator : IAECMaterialCategoryEnumerator, System.Collections.IEnumerator
		{
			private readonly Data _data;
			private int _count;
			private int _index;
			internal Enumerator(Data data)
			{
				this._data = data;
				this._count = data.Count;
				this._index = -1;
			}
			public AECMaterialCategory Current
			{
				get
				{
					// Throws before the first MoveNext and after MoveNext has returned false,
					// because _index is then -1 or equal to the count.
					if (_index < 0 || _index >= _data.Count)
						throw new System.InvalidOperationException(Brivelin.CyLLComponentsStringResources.StrID0007);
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
				if (_count != _data.Count)
					throw new System.InvalidOperationException(Brivelin.CyLLComponentsStringResources.StrID0008);
				// Pre-increments, so the first call moves from -1 to 0; on an empty list it
				// returns false at once.
				return ++_index < _count;
			}
			/// <summary>
			/// Takes a new count snapshot, so changes made before Reset no longer cause MoveNext to
			/// throw.
			/// </summary>
			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			}
		}
#endregion
#region Class ReadOnlyList
		/// <summary>
		/// Wraps the source's own Data rather than a copy. Reads therefore reflect later changes
		/// made through the source, while every mutating member here throws NotSupportedException.
		/// </summary>
		private sealed class ReadOnlyList : AECMaterialCategoryList
		{
			public ReadOnlyList(Data data)
				: base(data)
			{
			}
			public override int Capacity
			{
				get
				{
					return base.Capacity;
				}
				set
				{
					throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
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
					throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
				}
			}
			public override AECMaterialCategory this[int index]
			{
				get
				{
					return base[index];
				}
				set
				{
					throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
				}
			}
			public override int Add(AECMaterialCategory value)
			{
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
			}
			public override void AddRange(AECMaterialCategoryList collection)
			{
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
			}
			public override void AddRange(AECMaterialCategory[] array)
			{
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
			}
			public override void Clear()
			{
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
			}
			/// <summary>
			/// The base Clone copies the elements into new storage, and that storage is wrapped
			/// read-only again, so the clone neither tracks the source nor can be changed.
			/// </summary>
			public override object Clone()
			{
				return new ReadOnlyList(((AECMaterialCategoryList)base.Clone())._data);
			}
			public override void Insert(int index, AECMaterialCategory value)
			{
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
			}
			public override void RemoveAt(int index)
			{
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
			}
			public override void RemoveRange(int index, int count)
			{
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
			}
			public override void Reverse()
			{
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
			}
			public override void Reverse(int index, int count)
			{
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
			}
			public override void Sort()
			{
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
			}
			public override void Sort(System.Collections.IComparer comparer)
			{
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
			}
			public override void Sort(int index, int count, System.Collections.IComparer comparer)
			{
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
			}
			public override void TrimToSize()
			{
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0009);
			}
		}
#endregion
		/// <summary>
		/// Readonly, so a list stays tied to one Data for its lifetime; growth replaces Data.Items,
		/// not Data itself.
		/// </summary>
		[NineRays.Obfuscator.NotObfuscate]
		private readonly Data _data;
		/// <summary>
		/// Used only by ReadOnlyList to attach to another list's existing storage.
		/// </summary>
		private AECMaterialCategoryList(Data data)
		{
			this._data = data;
		}
		public AECMaterialCategoryList()
		{
			this._data = new Data();
			this._data.Items = new AECMaterialCategory[Data.DefaultCapacity];
		}
		/// <summary>
		/// A capacity of 0 gives a zero-length array; the first Add then grows it to 16 through
		/// EnsureCapacity.
		/// </summary>
		public AECMaterialCategoryList(int capacity)
		{
			if (capacity < 0)
				throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0010, capacity, Brivelin.CyLLComponentsStringResources.ExMessage_PositiveNumberRequired);
			this._data = new Data();
			this._data.Items = new AECMaterialCategory[capacity];
		}
		/// <summary>
		/// Sizes the new array to exactly the source's Count and copies references only. IsUnique
		/// is not taken from the source, so it starts false.
		/// </summary>
		public AECMaterialCategoryList(AECMaterialCategoryList collection)
		{
			if (collection == null)
				throw new CyUtil.BaseArgumentNullException("collection");
			this._data = new Data();
			this._data.Items = new AECMaterialCategory[collection.Count];
			System.Array.Copy(collection._data.Items, 0, _data.Items, 0, collection.Count);
			this._data.Count = collection.Count;
		}
		public AECMaterialCategoryList(AECMaterialCategory[] array)
		{
			if (array == null)
				throw new CyUtil.BaseArgumentNullException("array");
			this._data = new Data();
			this._data.Items = new AECMaterialCategory[array.Length];
			// IsUnique is still false on the fresh Data, so AddRangeElements copies without
			// checking for duplicates.
			AddRangeElements(array, array.Length);
		}
		public virtual int Capacity
		{
			get
			{
				return _data.Items.Length;
			}
			// Rejects values below Count so that SetCapacity never drops elements. Setting 0 on an
			// empty list results in 16 slots, not 0.
			set
			{
				if (value < _data.Count)
					throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0011, value, Brivelin.CyLLComponentsStringResources.ExMessage_GreaterOrEqualsRequired);
				_data.SetCapacity(value);
			}
		}
		public int Count
		{
			get
			{
				return _data.Count;
			}
		}
		public virtual bool IsFixedSize
		{
			get
			{
				return false;
			}
		}
		public virtual bool IsReadOnly
		{
			get
			{
				return false;
			}
		}
		/// <summary>
		/// Reports false; callers that share a list across threads must lock SyncRoot themselves.
		/// </summary>
		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}
		public virtual bool IsUnique
		{
			get
			{
				return _data.IsUnique;
			}
			// Turning the flag on first scans the current contents and throws
			// InvalidOperationException if any reference appears twice, leaving the flag off.
			// Turning it off needs no check.
			set
			{
				if (value == _data.IsUnique)
					return;
				if (value)
					CheckIsUnique();
				_data.IsUnique = value;
			}
		}
		public virtual AECMaterialCategory this[int index]
		{
			get
			{
				if (index < 0)
					throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0010, index, Brivelin.CyLLComponentsStringResources.ExMessage_PositiveNumberRequired);
				if (index >= _data.Count)
					throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0010, index, Brivelin.CyLLComponentsStringResources.ExMessage_LessNumberRequired);
				return _data.Items[index];
			}
			set
			{
				if (index < 0)
					throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0010, index, Brivelin.CyLLComponentsStringResources.ExMessage_PositiveNumberRequired);
				if (index >= _data.Count)
					throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0010, index, Brivelin.CyLLComponentsStringResources.ExMessage_LessNumberRequired);
				// Passing the target index lets an element be written back to its own slot without
				// counting as a duplicate of itself.
				if (_data.IsUnique)
					CheckIsUnique(value, index);
				_data.Items[index] = value;
			}
		}
		/// <summary>
		/// The cast throws InvalidCastException for objects of another type; null passes through.
		/// </summary>
		object IList.this[int index]
		{
			get { return this[index]; }
			set
			{
				this[index] = (AECMaterialCategory)value;
			}
		}
		/// <summary>
		/// Returns the shared Data, so a list and every read-only wrapper over it lock the same
		/// object.
		/// </summary>
		public object SyncRoot
		{
			get
			{
				return _data;
			}
		}
		/// <summary>
		/// The uniqueness check runs before any growth, so a rejected item leaves both the capacity
		/// and the contents unchanged.
		/// </summary>
		public virtual int Add(AECMaterialCategory value)
		{
			if (_data.IsUnique)
				CheckIsUnique(value);
			int count = this._data.Count;
			if (count == this._data.Items.Length)
				_data.EnsureCapacity(count + 1);
			_data.Items[count] = value;
			// Post-increment returns the old Count, which is the index the item was stored at; for
			// example, the third Add returns 2.
			return _data.Count++;
		}
		int IList.Add(object value)
		{
			return this.Add((AECMaterialCategory)value);
		}
		public virtual void AddRange(AECMaterialCategoryList collection)
		{
			if (collection == null)
				throw new CyUtil.BaseArgumentNullException("collection");
			// Passes Count rather than Items.Length because the source array has spare null slots
			// past its elements.
			AddRangeElements(collection._data.Items, collection.Count);
		}
		public virtual void AddRange(AECMaterialCategory[] array)
		{
			if (array == null)
				throw new CyUtil.BaseArgumentNullException("array");
			AddRangeElements(array, array.Length);
		}
		/// <summary>
		/// Searches only the used range with Array.BinarySearch. The list must already be sorted by
		/// the same comparer; a miss returns the bitwise complement of the insertion point.
		/// </summary>
		public int BinarySearch(AECMaterialCategory value, System.Collections.IComparer comparer)
		{
			return System.Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}
		/// <summary>
		/// Checks that index and count are non-negative and that their sum stays within Count
		/// before searching that sub-range.
		/// </summary>
		public int BinarySearch(int index, int count, AECMaterialCategory value, System.Collections.IComparer comparer)
		{
			if (index < 0)
				throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0010, index, Brivelin.CyLLComponentsStringResources.ExMessage_PositiveNumberRequired);
			if (count < 0)
				throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0012, count, Brivelin.CyLLComponentsStringResources.ExMessage_PositiveNumberRequired);
			if (index + count > _data.Count)
				throw new System.ArgumentException(Brivelin.CyLLComponentsStringResources.StrID0013);
			return System.Array.BinarySearch(_data.Items, index, count, value, comparer);
		}
		public virtual void Clear()
		{
			if (this._data.Count == 0)
				return;
			// Nulls the used slots so the list holds no references to removed items; the capacity
			// is kept.
			System.Array.Clear(this._data.Items, 0, this._data.Count);
			this._data.Count = 0;
		}
		/// <summary>
		/// Shallow: the new list holds the same references and keeps IsUnique. Its capacity equals
		/// Count, so cloning an empty list gives a zero-length array.
		/// </summary>
		public virtual object Clone()
		{
			AECMaterialCategoryList clone = new AECMaterialCategoryList(_data.Count);
			System.Array.Copy(_data.Items, 0, clone._data.Items, 0, _data.Count);
			clone._data.Count = _data.Count;
			clone._data.IsUnique = _data.IsUnique;
			return clone;
		}
		public bool Contains(AECMaterialCategory value)
		{
			return IndexOf(value) >= 0;
		}
		bool IList.Contains(object value)
		{
			return Contains((AECMaterialCategory)value);
		}
		/// <summary>
		/// Deep: each non-null element is replaced by its own Clone() result, and nulls stay null.
		/// IsUnique is not set on the result, so it stays false.
		/// </summary>
		public AECMaterialCategoryList Copy()
		{
			int count = this._data.Count;
			AECMaterialCategoryList clone = new AECMaterialCategoryList(count);
			AECMaterialCategory[] items = _data.Items;
			AECMaterialCategory[] cloneItems = clone._data.Items;
			for (int i = 0; i < count; i++)
			{
				if (items[i] != null)
					cloneItems[i] = (AECMaterialCategory)items[i].Clone();
			}
			clone._data.Count = count;
			return clone;
		}
		public void CopyTo(AECMaterialCategory[] array)
		{
			((ICollection)this).CopyTo(array, 0);
		}
		public void CopyTo(AECMaterialCategory[] array, int arrayIndex)
		{
			((ICollection)this).CopyTo(array, arrayIndex);
		}
		/// <summary>
		/// Validation goes through Data.CheckCopyTo, then only the Count used slots are copied
		/// starting at arrayIndex.
		/// </summary>
		void ICollection.CopyTo(System.Array array, int arrayIndex)
		{
			_data.CheckCopyTo(array, arrayIndex);
			System.Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}
		public IAECMaterialCategoryEnumerator GetEnumerator()
		{
			// Each enumerator reads the live shared Data, not a snapshot of the elements.
			return new Enumerator(_data);
		}
		System.Collections.IEnumerator IEnumerable.GetEnumerator()
		{
			return (System.Collections.IEnumerator)GetEnumerator();
		}
		/// <summary>
		/// Matches by reference, not Equals, and returns the first matching index. Contains, Remove
		/// and every uniqueness check inherit this behaviour.
		/// </summary>
		public int IndexOf(AECMaterialCategory value)
		{
			int count = this._data.Count;
			AECMaterialCategory[] items = _data.Items;
			if (value == null)
			{
				for (int i = 0; i < count; i++)
				{
					if (items[i] == null)
						return i;
				}
				return -1;
			}
			for (int i = 0; i < count; i++)
			{
				if ((object)value == (object)items[i])
					return i;
			}
			return -1;
		}
		int IList.IndexOf(object value)
		{
			return this.IndexOf((AECMaterialCategory)value);
		}
		public virtual void Insert(int index, AECMaterialCategory value)
		{
			int count = this._data.Count;
			if (index < 0)
				throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0010, index, Brivelin.CyLLComponentsStringResources.ExMessage_PositiveNumberRequired);
			// index may equal Count, which appends at the end.
			if (index > count)
				throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0010, index, Brivelin.CyLLComponentsStringResources.ExMessage_LessOrEqualsRequired);
			// Uniqueness is checked before growing or shifting, so a rejected insert changes
			// nothing.
			if (_data.IsUnique)
				CheckIsUnique(value);
			if (count == this._data.Items.Length)
				_data.EnsureCapacity(count + 1);
			// Example: Count 3 and index 1 move slots 1 and 2 up to 2 and 3, which frees slot 1;
			// appending at index 3 skips the shift.
			if (index < count)
			{
				System.Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
			}
			_data.Items[index] = value;
			_data.Count++;
		}
		void IList.Insert(int index, object value)
		{
			this.Insert(index, (AECMaterialCategory)value);
		}
		/// <summary>
		/// The result shares the given list's storage; see ReadOnlyList.
		/// </summary>
		public static AECMaterialCategoryList ReadOnly(AECMaterialCategoryList collection)
		{
			if (collection == null)
				throw new CyUtil.BaseArgumentNullException("collection");
			return new ReadOnlyList(collection._data);
		}
		/// <summary>
		/// Removes only the first reference-equal match and does nothing when there is none.
		/// </summary>
		public void Remove(AECMaterialCategory value)
		{
			int index = IndexOf(value);
			if (index >= 0)
				RemoveAt(index);
		}
		void IList.Remove(object value)
		{
			this.Remove((AECMaterialCategory)value);
		}
		public virtual void RemoveAt(int index)
		{
			if (index < 0)
				throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0010, index, Brivelin.CyLLComponentsStringResources.ExMessage_PositiveNumberRequired);
			if (index >= _data.Count)
				throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0010, index, Brivelin.CyLLComponentsStringResources.ExMessage_LessNumberRequired);
			var d = _data;
			// Count is decremented first, and the new Count is the index of the last slot in use
			// before the removal. Example: Count 5, RemoveAt(1) sets Count to 4, shifts slots 2 to
			// 4 down to 1 to 3, then nulls slot 4.
			int count, endIndex = --d.Count;
			count = endIndex;
			var items = _data.Items;
			if (index < count)
			{
				System.Array.Copy(items, index + 1, items, index, count - index);
			}
			// Clears the vacated last slot so the list keeps no stale reference to the moved
			// element.
			items[count] = null;
		}
		public virtual void RemoveRange(int index, int count)
		{
			if (index < 0)
				throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0010, index, Brivelin.CyLLComponentsStringResources.ExMessage_PositiveNumberRequired);
			if (count < 0)
				throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0012, count, Brivelin.CyLLComponentsStringResources.ExMessage_PositiveNumberRequired);
			if (index + count > _data.Count)
				throw new System.ArgumentException(Brivelin.CyLLComponentsStringResources.StrID0013);
			if (count == 0)
				return;
			// Example: Count 10, RemoveRange(2, 3) sets Count to 7, moves the 5 items from slot 5
			// down to slot 2, then clears slots 7 to 9.
			_data.Count -= count;
			if (index < _data.Count)
			{
				System.Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			}
			System.Array.Clear(_data.Items, _data.Count, count);
		}
		public virtual void Reverse()
		{
			if (_data.Count > 1)
				System.Array.Reverse(_data.Items, 0, _data.Count);
		}
		public virtual void Reverse(int index, int count)
		{
			if (index < 0)
				throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0010, index, Brivelin.CyLLComponentsStringResources.ExMessage_PositiveNumberRequired);
			if (count < 0)
				throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0012, count, Brivelin.CyLLComponentsStringResources.ExMessage_PositiveNumberRequired);
			if (index + count > _data.Count)
				throw new System.ArgumentException(Brivelin.CyLLComponentsStringResources.StrID0013);
			// The guards skip Array.Reverse when there is nothing to swap; the argument checks
			// still run first.
			if (count > 1 && _data.Count > 1)
			{
				System.Array.Reverse(_data.Items, index, count);
			}
		}
		/// <summary>
		/// Uses each element's IComparable implementation through Array.Sort, which throws
		/// InvalidOperationException if the elements cannot be compared.
		/// </summary>
		public virtual void Sort()
		{
			if (_data.Count > 1)
				System.Array.Sort(_data.Items, 0, _data.Count);
		}
		public virtual void Sort(System.Collections.IComparer comparer)
		{
			if (_data.Count > 1)
				System.Array.Sort(_data.Items, 0, _data.Count, comparer);
		}
		public virtual void Sort(int index, int count, System.Collections.IComparer comparer)
		{
			if (index < 0)
				throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0010, index, Brivelin.CyLLComponentsStringResources.ExMessage_PositiveNumberRequired);
			if (count < 0)
				throw new CyUtil.BaseArgumentOutOfRangeException(Brivelin.CyLLComponentsStringResources.StrID0012, count, Brivelin.CyLLComponentsStringResources.ExMessage_PositiveNumberRequired);
			if (index + count > _data.Count)
				throw new System.ArgumentException(Brivelin.CyLLComponentsStringResources.StrID0013);
			if (count > 1 && _data.Count > 1)
			{
				System.Array.Sort(_data.Items, index, count, comparer);
			}
		}
		/// <summary>
		/// The returned array has exactly Count slots and is independent of the list's storage.
		/// </summary>
		public AECMaterialCategory[] ToArray()
		{
			AECMaterialCategory[] array = new AECMaterialCategory[_data.Count];
			System.Array.Copy(_data.Items, array, _data.Count);
			return array;
		}
		/// <summary>
		/// Shrinks capacity to Count, except that an empty list gets 16 slots because of
		/// SetCapacity's zero case.
		/// </summary>
		public virtual void TrimToSize()
		{
			_data.SetCapacity(_data.Count);
		}
		/// <summary>
		/// arrayCount is separate from array.Length so that another list's backing array can be
		/// passed with only its used prefix counted.
		/// </summary>
		private void AddRangeElements(AECMaterialCategory[] array, int arrayCount)
		{
			if (arrayCount == 0)
				return;
			// All incoming items are checked against the current contents before any are copied,
			// so a failing check leaves the list unchanged. Items within the incoming array are
			// also compared with each other.
			if (_data.IsUnique)
			{
				for (int i = 0; i < arrayCount; i++)
				{
					CheckIsUnique(array[i]);
					for (int j = 0; j < i; j++)
						if ((object)array[i] == (object)array[j])
							throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0015);
				}
			}
			// Grows only when the combined count exceeds capacity; EnsureCapacity takes the larger
			// of doubling and the exact need.
			if (_data.Count + arrayCount > _data.Items.Length)
				_data.EnsureCapacity(_data.Count + arrayCount);
			System.Array.Copy(array, 0, _data.Items, _data.Count, arrayCount);
			_data.Count += arrayCount;
		}
		/// <summary>
		/// Walks from the end and asks IndexOf for the first occurrence of each item; an earlier
		/// first occurrence means a duplicate. Example: [A, B, A] at i=2 gives IndexOf(A)=0 &lt; 2,
		/// so it throws. Index 0 is skipped because nothing lies before it.
		/// </summary>
		private void CheckIsUnique()
		{
			AECMaterialCategory[] items = _data.Items;
			for (int i = _data.Count - 1; i > 0; i--)
			{
				if (IndexOf(items[i]) < i)
					throw new System.InvalidOperationException(Brivelin.CyLLComponentsStringResources.StrID0014);
			}
		}
		/// <summary>
		/// Throws NotSupportedException if the reference is already present anywhere in the list;
		/// null counts too, once a null is stored.
		/// </summary>
		private void CheckIsUnique(AECMaterialCategory item)
		{
			if (IndexOf(item) >= 0)
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0015);
		}
		/// <summary>
		/// Like the single-argument check, but a match at the slot being overwritten is allowed.
		/// </summary>
		private void CheckIsUnique(AECMaterialCategory item, int index)
		{
			int i = IndexOf(item);
			if (i >= 0 && i != index)
				throw new System.NotSupportedException(Brivelin.CyLLComponentsStringResources.StrID0015);
		}
	}
}
