/*
 * Keeps an ordered, growable list of SketchItem references in one Data holder: the array, the live
 * count and an optional uniqueness flag. Typed members do the work, and the IList/ICollection
 * members cast their object arguments and forward to them. Writes grow the array through
 * Data.EnsureCapacity, shift elements with Array.Copy and null out freed slots. Every adding path
 * runs the uniqueness checks first when IsUnique is on, and items are matched by reference.
 * ReadOnly wraps the same Data in a subclass whose mutators throw, and the enumerator snapshots
 * Count to stop iteration after the size changes.
 */
using System;
using System.Collections;

namespace Brivelin.CyGUI.Sketches
{
	public interface ISketchItemCollection : ICollection
	{
		SketchItem this[int index] { get; set; }
		new object SyncRoot { get; }
	}

	/// <summary>
	/// Typed IList contract; the new members hide the object-based IList ones so callers get
	/// SketchItem signatures, while the class still implements the object versions explicitly.
	/// </summary>
	public interface ISketchItemList : IList, ISketchItemCollection, ICloneable
	{
		new int Add(SketchItem value);
		new void Clear();
		bool Contains(SketchItem value);
		int IndexOf(SketchItem value);
		void Insert(int index, SketchItem value);
		new void Remove(SketchItem value);
		new object SyncRoot { get; }
	}

	public interface ISketchItemEnumerable : IEnumerable
	{
		new ISketchItemEnumerator GetEnumerator();
	}

	public interface ISketchItemEnumerator : IEnumerator
	{
		new SketchItem Current { get; }
		new bool MoveNext();
		new void Reset();
	}

	[Serializable]
	public class SketchItemList : ISketchItemList
	{
		#region Fields & Constructors

		/// <summary>
		/// Holds all list state. A ReadOnly view shares this same instance, and SyncRoot hands it
		/// out, so the list and its views lock on one object.
		/// </summary>
		[NineRays.Obfuscator.NotObfuscateAttribute]
		private readonly Data _data;

		/// <summary>
		/// Wraps an existing Data without copying; ReadOnlyList uses it so the view and the source
		/// see the same items and Count.
		/// </summary>
		private SketchItemList(Data data)
		{
			_data = data;
		}

		/// <summary>
		/// Starts with 16 empty slots, Count 0 and IsUnique false.
		/// </summary>
		public SketchItemList()
		{
			_data = new Data();

			_data.Items = new SketchItem[Data.InitialCapacity];
		}

		/// <summary>
		/// A capacity of 0 is allowed and gives an empty array; the first Add then grows it to 16
		/// through EnsureCapacity.
		/// </summary>
		public SketchItemList(int capacity)
		{
			if (capacity < 0) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("capacity", capacity, Strings.ValueMustBeZeroOrPositive);

			_data = new Data();

			_data.Items = new SketchItem[capacity];
		}

		/// <summary>
		/// Sizes the new array to exactly collection.Count and copies only the live items. IsUnique
		/// is not carried over, so Copy returns a list that accepts duplicates, while Clone keeps
		/// the flag.
		/// </summary>
		public SketchItemList(SketchItemList collection)
		{
			if (collection == null) throw new Brivelin.PrilaZo.BaseArgumentNullException("collection");

			_data = new Data();

			_data.Items = new SketchItem[collection.Count];

			AddArrayRange(collection._data.Items, collection.Count);
		}

		public SketchItemList(SketchItem[] array)
		{
			if (array == null) throw new Brivelin.PrilaZo.BaseArgumentNullException("array");

			_data = new Data();

			_data.Items = new SketchItem[array.Length];

			AddArrayRange(array, array.Length);
		}

		#endregion

		#region Properties & Indexers

		/// <summary>
		/// Reading gives the array length, not Count. Setting below Count throws, setting to the
		/// current length does nothing, and setting 0 on an empty list allocates 16 slots, as
		/// SetCapacity does.
		/// </summary>
		public virtual int Capacity
		{
			get
			{
				return _data.Items.Length;
			}
			set
			{
				if (value < _data.Count) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("value", value, Strings.CapacityMustBeAtLeastAsMuchAsCount);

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

		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Turning the flag on scans the existing items first and throws InvalidOperationException
		/// if two are the same reference, which leaves the flag off. Turning it off never checks.
		/// </summary>
		public virtual bool IsUnique
		{
			get
			{
				return _data.IsUnique;
			}
			set
			{
				if (value == _data.IsUnique) return;

				if (value) CheckUniqueness();

				_data.IsUnique = value;
			}
		}

		/// <summary>
		/// Only indexes 0..Count-1 are valid, even when the array has spare slots beyond Count.
		/// </summary>
		public virtual SketchItem this[int index]
		{
			get
			{
				if (index < 0) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, Strings.IndexMustBeZeroOrPositive);
				if (index >= _data.Count) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, Strings.IndexMustBeSmallerOrEqualToCountMinusOne);

				return _data.Items[index];
			}
			set
			{
				if (index < 0) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, Strings.IndexMustBeZeroOrPositive);
				if (index >= _data.Count) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, Strings.IndexMustBeSmallerOrEqualToCountMinusOne);
				// The item may be written back to its own slot; this throws only when the item
				// sits at another index.
				if (_data.IsUnique) CheckUniqueness(value, index);

				_data.Items[index] = value;
			}
		}

		/// <summary>
		/// Casts with (SketchItem), so a non-SketchItem argument throws InvalidCastException while
		/// null passes through.
		/// </summary>
		object IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				this[index] = (SketchItem)value;
			}
		}

		/// <summary>
		/// Returns the shared Data, which any ReadOnly view of this list also returns.
		/// </summary>
		public object SyncRoot
		{
			get
			{
				return _data;
			}
		}

		#endregion

		#region Add - Methods

		/// <summary>
		/// Grows only when the array is full, e.g. Count 16 in 16 slots grows to 32. The
		/// post-increment returns the old Count, which is the index just written.
		/// </summary>
		public virtual int Add(SketchItem value)
		{
			if (_data.IsUnique) CheckUniqueness(value);

			int count = _data.Count;

			if (count == _data.Items.Length) _data.EnsureCapacity(count + 1);

			_data.Items[count] = value;

			return _data.Count++;
		}

		int IList.Add(object value)
		{
			return Add((SketchItem)value);
		}

		/// <summary>
		/// Passes the source's backing array with its live Count, so spare slots beyond Count are
		/// never copied.
		/// </summary>
		public virtual void AddRange(SketchItemList collection)
		{
			if (collection == null) throw new Brivelin.PrilaZo.BaseArgumentNullException("collection");

			AddArrayRange(collection._data.Items, collection.Count);
		}

		public virtual void AddRange(SketchItem[] array)
		{
			if (array == null) throw new Brivelin.PrilaZo.BaseArgumentNullException("array");

			AddArrayRange(array, array.Length);
		}

		#endregion

		/// <summary>
		/// The live range must already be sorted by the same comparer. As with Array.BinarySearch,
		/// a miss returns the bitwise complement of the insertion index, e.g. ~2 = -3 when the
		/// value belongs before position 2.
		/// </summary>
		public int BinarySearch(SketchItem value, IComparer comparer)
		{
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}

		/// <summary>
		/// The range checks use the list's Count, so a range that reaches into spare capacity is
		/// rejected before the search.
		/// </summary>
		public int BinarySearch(int index, int count, SketchItem value, IComparer comparer)
		{
			if (index < 0) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, Strings.IndexMustBeZeroOrPositive);
			if (count < 0) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("count", count, Strings.ValueMustBeZeroOrPositive);
			if (index + count > _data.Count) throw new Brivelin.PrilaZo.BaseArgumentException(Strings.IndexAndCountMustNotExceedCount);

			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		#region Clear - Methods

		/// <summary>
		/// Clears only the live slots so their items can be collected; the array keeps its
		/// capacity.
		/// </summary>
		public virtual void Clear()
		{
			if (_data.Count == 0) return;

			Array.Clear(_data.Items, 0, _data.Count);

			_data.Count = 0;
		}

		#endregion

		#region Clone - Method

		/// <summary>
		/// Allocates exactly Count slots and copies the uniqueness flag, unlike the copy
		/// constructor. The SketchItem references are shared with this list, not cloned.
		/// </summary>
		public virtual object Clone()
		{
			SketchItemList clone = new SketchItemList(_data.Count);

			Array.Copy(_data.Items, 0, clone._data.Items, 0, _data.Count);

			clone._data.Count = _data.Count;
			clone._data.IsUnique = _data.IsUnique;

			return clone;
		}

		#endregion

		#region Contains - Method

		/// <summary>
		/// Goes through IndexOf, so membership is by reference.
		/// </summary>
		public bool Contains(SketchItem value)
		{
			return IndexOf(value) >= 0;
		}

		bool IList.Contains(object value)
		{
			return Contains((SketchItem)value);
		}

		#endregion


		#region Copy - Methods

		public SketchItemList Copy()
		{
			return new SketchItemList(this);
		}

		public void CopyTo(SketchItem[] array)
		{
			((ICollection)this).CopyTo(array, 0);
		}

		public void CopyTo(SketchItem[] array, int arrayIndex)
		{
			((ICollection)this).CopyTo(array, arrayIndex);
		}

		/// <summary>
		/// Both typed CopyTo overloads end here; only the Count live items are written, starting at
		/// arrayIndex.
		/// </summary>
		void ICollection.CopyTo(Array array, int arrayIndex)
		{
			_data.ValidateCopyToArguments(array, arrayIndex);

			Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}

		#endregion


		#region GetEnumerator - Method

		/// <summary>
		/// The enumerator reads the shared Data directly, so it walks the live array rather than a
		/// snapshot of the items.
		/// </summary>
		public ISketchItemEnumerator GetEnumerator()
		{
			// ReadOnly is not tested

			return new Enumerator(_data);
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			// ReadOnly is not tested

			return (IEnumerator)GetEnumerator();
		}

		#endregion


		#region IndexOf - Method

		/// <summary>
		/// The object cast makes the comparison by reference, so any == or Equals defined on
		/// SketchItem is bypassed; null gets its own loop. Returns the first match or -1.
		/// </summary>
		public int IndexOf(SketchItem value)
		{
			// ReadOnly is not tested

			int count = _data.Count;
			SketchItem[] items = _data.Items;

			if (value == null)
			{
				for (int i = 0; i < count; i++)
				{
					if (items[i] == null) return i;
				}

				return -1;
			}

			for (int i = 0; i < count; i++)
			{
				if ((object)value == items[i]) return i;
			}

			return -1;
		}

		int IList.IndexOf(object value)
		{
			// ReadOnly is not tested
			return IndexOf((SketchItem)value);
		}

		#endregion


		#region Insert - Method

		/// <summary>
		/// index may equal Count, which appends. Growing comes before the shift so the shift has
		/// room; e.g. Count 3, index 1: items 1..2 move to 2..3, then slot 1 gets value.
		/// </summary>
		public virtual void Insert(int index, SketchItem value)
		{
			int count = _data.Count;

			if (index < 0) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, Strings.IndexMustBeZeroOrPositive);
			if (index > count) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, Strings.IndexMustBeSmallerOrEqualToCount);

			if (_data.IsUnique) CheckUniqueness(value);

			if (count == _data.Items.Length) _data.EnsureCapacity(count + 1);
			if (index < count) Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);

			_data.Items[index] = value;
			_data.Count++;
		}

		void IList.Insert(int index, object value)
		{
			Insert(index, (SketchItem)value);
		}

		#endregion


		#region ReadOnly - Method

		/// <summary>
		/// The view shares Data with collection, so later changes to collection show through it,
		/// while the view's own mutators throw NotSupportedException.
		/// </summary>
		public static SketchItemList ReadOnly(SketchItemList collection)
		{
			if (collection == null) throw new Brivelin.PrilaZo.BaseArgumentNullException("collection");

			return new ReadOnlyList(collection._data);
		}

		#endregion


		#region Remove - Methods

		/// <summary>
		/// On a ReadOnly view this throws only when the item is found, because the overridden
		/// RemoveAt is reached only then.
		/// </summary>
		public void Remove(SketchItem value)
		{
			// IndexOf is not tested
			int index = IndexOf(value);

			if (index >= 0) RemoveAt(index);
		}

		void IList.Remove(object value)
		{
			Remove((SketchItem)value);
		}

		/// <summary>
		/// Count is lowered first, so count is the new size and also the index of the last old
		/// slot. E.g. Count 4, index 1: count becomes 3, items 2..3 move to 1..2 and slot 3 is
		/// nulled.
		/// </summary>
		public virtual void RemoveAt(int index)
		{
			if (index < 0) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, Strings.IndexMustBeZeroOrPositive);
			if (index >= _data.Count) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, Strings.IndexMustBeSmallerOrEqualToCountMinusOne);

			int count = --_data.Count;
			SketchItem[] items = _data.Items;

			if (index < count) Array.Copy(items, index + 1, items, index, count - index);

			items[count] = null;
		}

		/// <summary>
		/// E.g. Count 10, index 2, count 3: Count becomes 7, items 5..9 move to 2..6 and slots 7..9
		/// are cleared. A count of 0 returns only after the range checks pass.
		/// </summary>
		public virtual void RemoveRange(int index, int count)
		{
			if (index < 0) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, Strings.IndexMustBeZeroOrPositive);
			if (count < 0) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("count", count, Strings.ValueMustBeZeroOrPositive);
			if (index + count > _data.Count) throw new Brivelin.PrilaZo.BaseArgumentException(Strings.IndexAndCountMustNotExceedCount);

			if (count == 0) return;

			_data.Count -= count;

			if (index < _data.Count)
			{
				Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			}

			Array.Clear(_data.Items, _data.Count, count);
		}

		#endregion


		#region Reverse - Methods

		public virtual void Reverse()
		{
			if (_data.Count > 1) Array.Reverse(_data.Items, 0, _data.Count);
		}

		public virtual void Reverse(int index, int count)
		{
			if (index < 0) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, Strings.IndexMustBeZeroOrPositive);
			if (count < 0) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("count", count, Strings.ValueMustBeZeroOrPositive);
			if (index + count > _data.Count) throw new Brivelin.PrilaZo.BaseArgumentException(Strings.IndexAndCountMustNotExceedCount);

			if (count > 1 && _data.Count > 1) Array.Reverse(_data.Items, index, count);
		}

		#endregion


		#region Sort - Methods

		/// <summary>
		/// Without a comparer Array.Sort relies on the items' IComparable and throws
		/// InvalidOperationException if they lack it.
		/// </summary>
		public virtual void Sort()
		{
			if (_data.Count > 1) Array.Sort(_data.Items, 0, _data.Count);
		}

		public virtual void Sort(IComparer comparer)
		{
			if (_data.Count > 1) Array.Sort(_data.Items, 0, _data.Count, comparer);
		}

		public virtual void Sort(int index, int count, IComparer comparer)
		{
			if (index < 0) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("index", index, Strings.IndexMustBeZeroOrPositive);
			if (count < 0) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("count", count, Strings.ValueMustBeZeroOrPositive);
			if (index + count > _data.Count) throw new Brivelin.PrilaZo.BaseArgumentException(Strings.IndexAndCountMustNotExceedCount);

			if (count > 1 && _data.Count > 1) Array.Sort(_data.Items, index, count, comparer);
		}

		#endregion

		/// <summary>
		/// Returns a new array of exactly Count items; an empty list gives an empty array.
		/// </summary>
		public SketchItem[] ToArray()
		{
			SketchItem[] array = new SketchItem[_data.Count];

			Array.Copy(_data.Items, array, _data.Count);

			return array;
		}


		#region TrimToSize - Method

		/// <summary>
		/// On an empty list this does not shrink to zero, because SetCapacity maps 0 to 16 slots.
		/// </summary>
		public virtual void TrimToSize()
		{
			_data.SetCapacity(_data.Count);
		}

		#endregion


		#region Non-Public Members

		#region Data - Subclass

		/// <summary>
		/// Items may be longer than Count; the removal methods and Clear null every slot at or
		/// beyond Count.
		/// </summary>
		[Serializable]
		[NineRays.Obfuscator.NotObfuscateAttribute]
		private sealed class Data
		{
			#region Fields

			[NineRays.Obfuscator.NotObfuscateAttribute]
			public const int InitialCapacity = 16;

			[NineRays.Obfuscator.NotObfuscateAttribute]
			public SketchItem[] Items;
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public int Count;
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public bool IsUnique;

			#endregion

			#region Methods

			/// <summary>
			/// An empty source with arrayIndex 0 returns early, so copying an empty list into an
			/// empty array succeeds although arrayIndex &gt;= Length would throw. Otherwise all
			/// Count items must fit from arrayIndex on: length 5 and arrayIndex 2 take at most 3.
			/// </summary>
			public void ValidateCopyToArguments(Array array, int arrayIndex)
			{
				if (array == null) throw new Brivelin.PrilaZo.BaseArgumentNullException("array");
				if (array.Rank > 1) throw new Brivelin.PrilaZo.BaseArgumentException(Strings.ArrayMustBeSingleDimension, "array");

				if (arrayIndex == 0 && Count == 0) return;

				if (arrayIndex < 0) throw new Brivelin.PrilaZo.BaseArgumentOutOfRangeException("arrayIndex", arrayIndex, Strings.ValueMustBeZeroOrPositive);
				if (arrayIndex >= array.Length) throw new Brivelin.PrilaZo.BaseArgumentException(Strings.ArgumentMustBeSmallerThanLength, "arrayIndex");
				if (Count > array.Length - arrayIndex) throw new Brivelin.PrilaZo.BaseArgumentException(Strings.ArrayMustBeAtLeastAsLongAsSourceCollectionCount, "array");
			}

			/// <summary>
			/// Doubles the array, or starts at 16 from an empty one, and uses the requested size
			/// when doubling falls short: length 16 needing 17 gives 32, needing 40 gives 40.
			/// </summary>
			public void EnsureCapacity(int capacity)
			{
				int newCapacity = (Items.Length == 0 ? InitialCapacity : Items.Length * 2);

				if (newCapacity < capacity) newCapacity = capacity;

				SetCapacity(newCapacity);
			}

			/// <summary>
			/// Copies the first Count items into a new array of the given size, so callers must
			/// keep capacity &gt;= Count. A request for 0 allocates 16 slots instead.
			/// </summary>
			public void SetCapacity(int capacity)
			{
				if (capacity == Items.Length) return;

				if (capacity == 0)
				{
					Items = new SketchItem[InitialCapacity];

					return;
				}

				SketchItem[] newItems = new SketchItem[capacity];

				Array.Copy(Items, newItems, Count);

				Items = newItems;
			}

			#endregion
		}

		#endregion

		#region Enumerator - Subclass

		/// <summary>
		/// Walks the shared Data by index. It records Count when created or Reset, and MoveNext
		/// throws once the live Count differs, so an Add or Remove during a foreach stops it; the
		/// check compares sizes only.
		/// </summary>
		[Serializable]
		private sealed class Enumerator : ISketchItemEnumerator
		{
			#region Fields & Constructors

			private readonly Data _data;
			private int _count;
			private int _index;

			internal Enumerator(Data data)
			{
				_data = data;
				_count = data.Count;

				_index = -1; // Index is incremented in MoveNext!
			}

			#endregion

			#region IEnumerator Implementation

			public SketchItem Current
			{
				get
				{
					// Valid only after a MoveNext that returned true and while the index is below
					// the live Count.
					if (_index < 0 || _index >= _data.Count)
					{
						throw new InvalidOperationException(Strings.CurrentMustBeValid);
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
				if (_count != _data.Count) throw new InvalidOperationException(Strings.ListMustNotBeModifiedInForeach);

				// Past the end _index keeps rising above _count, so further calls return false and
				// Current throws.
				return ++_index < _count;
			}

			public void Reset()
			{
				_count = _data.Count;

				_index = -1; // Index is incremented in MoveNext!
			}

			#endregion
		}

		#endregion

		#region ReadOnlyList - Subclass

		/// <summary>
		/// Read-only view over a shared Data: reads fall through to the base class, while every
		/// override that would change items, order, capacity or the flag throws
		/// NotSupportedException.
		/// </summary>
		private sealed class ReadOnlyList : SketchItemList
		{
			public ReadOnlyList(Data data) : base(data)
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
					throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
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
					throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
				}
			}

			public override SketchItem this[int index]
			{
				get
				{
					return base[index];
				}
				set
				{
					throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
				}
			}

			public override int Add(SketchItem value)
			{
				throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
			}

			public override void AddRange(SketchItemList collection)
			{
				throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
			}

			public override void AddRange(SketchItem[] array)
			{
				throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
			}

			public override void Clear()
			{
				throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
			}

			/// <summary>
			/// base.Clone builds a writable list with its own Data; wrapping that Data gives a
			/// read-only list no longer tied to the original source.
			/// </summary>
			public override object Clone()
			{
				return new ReadOnlyList(((SketchItemList)base.Clone())._data);
			}

			public override void Insert(int index, SketchItem value)
			{
				throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
			}

			public override void RemoveAt(int index)
			{
				throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
			}

			public override void RemoveRange(int index, int count)
			{
				throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
			}

			public override void Reverse()
			{
				throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
			}

			public override void Reverse(int index, int count)
			{
				throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
			}

			public override void Sort()
			{
				throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
			}

			public override void Sort(IComparer comparer)
			{
				throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
			}

			public override void Sort(int index, int count, IComparer comparer)
			{
				throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
			}

			public override void TrimToSize()
			{
				throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustBeWritable);
			}
		}

		#endregion


		#region Non-Public Members

		/// <summary>
		/// Appends the first length entries of array after the live items, growing once to at least
		/// Count + length. With IsUnique set, each entry is checked against the list and against
		/// the entries before it in array, so duplicates within the batch are refused. All checks
		/// run before anything is written, so a refused batch leaves the list unchanged.
		/// </summary>
		private void AddArrayRange(SketchItem[] array, int length)
		{
			if (length == 0) return;

			if (_data.IsUnique)
			{
				for (int i = 0; i < length; i++)
				{
					CheckUniqueness(array[i]);

					for (int j = 0; j < i; j++)
					{
						if ((object)array[j] == array[i]) throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustHoldOnlyUniqueObjects);
					}
				}
			}

			if (_data.Count + length > _data.Items.Length) _data.EnsureCapacity(_data.Count + length);

			Array.Copy(array, 0, _data.Items, _data.Count, length);

			_data.Count += length;
		}

		/// <summary>
		/// Walks from the last item down to index 1; since IndexOf returns the first match, a
		/// result below i means an earlier duplicate. E.g. [A, B, A]: at i = 2 IndexOf(A) is 0, so
		/// it throws.
		/// </summary>
		private void CheckUniqueness()
		{
			SketchItem[] items = _data.Items;

			for (int i = _data.Count - 1; i > 0; i--)
			{
				if (IndexOf(items[i]) < i)
				{
					throw new InvalidOperationException(Strings.AllObjectsMustBeUnique);
				}
			}
		}

		/// <summary>
		/// Used for new items: any reference already present is refused, including null when the
		/// list already holds a null.
		/// </summary>
		private void CheckUniqueness(SketchItem value)
		{
			if (IndexOf(value) >= 0) throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustHoldOnlyUniqueObjects);
		}

		private void CheckUniqueness(SketchItem value, int index)
		{
			int existingIndex = IndexOf(value);

			if (existingIndex >= 0 && existingIndex != index) throw new Brivelin.PrilaZo.BaseNotSupportedException(Strings.ListMustHoldOnlyUniqueObjects);
		}

		#endregion

		#endregion
	}
}
