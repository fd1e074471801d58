/*
 * Keeps BStory references in a growable array held by a private Data object. Count marks how many
 * leading slots are in use, and an optional IsUnique flag makes adds, inserts and indexed sets
 * reject an item already present. All public members read and write through that one Data
 * instance. The read-only wrapper and the enumerator hold the same instance rather than a copy, so
 * they see later changes made through the list that created them. Growth goes through
 * Data.EnsureCapacity and Data.SetCapacity, and removals null the vacated tail slots so the array
 * keeps no references beyond Count.
 */
using System;
using System.Collections;
using NineRays.Obfuscator;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Model;

namespace Brivelin.CyAEC.Collections
{
	[Serializable]
	public class StoryList : IStoryList, IStoryCollection, IList, ICollection, IEnumerable, ICloneable
	{
		/// <summary>
		/// Wraps an existing Data without copying it; ReadOnlyList uses this so the wrapper and the
		/// source list share one array and count.
		/// </summary>
		private StoryList(Data list)
		{
			_data = list;
		}

		/// <summary>
		/// Starts with a 16-slot array, matching Data.DefaultCapacity.
		/// </summary>
		public StoryList()
		{
			_data = new Data();
			_data.Items = new BStory[16];
		}

		/// <summary>
		/// A capacity of 0 is allowed and gives an empty array; the first Add then grows it to 16
		/// through EnsureCapacity.
		/// </summary>
		public StoryList(int capacity)
		{
			if (capacity < 0)
			{
				throw new BaseArgumentOutOfRangeException("capacity", capacity, "Capacity cannot be negative");
			}

			_data = new Data();
			_data.Items = new BStory[capacity];
		}

		/// <summary>
		/// Sizes the new array to exactly the source count and copies only the used slots. The new
		/// list's IsUnique starts off, so AddRange does not check the copied items.
		/// </summary>
		public StoryList(StoryList collection)
		{
			if (collection == null)
			{
				throw new BaseArgumentNullException("collection");
			}

			_data = new Data();
			_data.Items = new BStory[collection.Count];
			AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// The array is copied slot by slot into a new one of the same length, so later changes to
		/// the passed array do not reach the list.
		/// </summary>
		public StoryList(BStory[] array)
		{
			if (array == null)
			{
				throw new BaseArgumentNullException("array");
			}

			_data = new Data();
			_data.Items = new BStory[array.Length];
			AddRange(array, array.Length);
		}

		public virtual int Capacity
		{
			get { return _data.Items.Length; }
			// Setting 0 on an empty list makes SetCapacity allocate a 16-slot array, so reading
			// Capacity back then returns 16, not 0.
			set
			{
				if (value < _data.Count)
				{
					throw new BaseArgumentOutOfRangeException("value", value,
						"Cannot set capacity less than the current count of items in the collection");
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
			// Turning the flag on scans the current items and throws InvalidOperationException if
			// any appear twice, leaving the flag off; turning it off needs no check.
			set
			{
				if (value == _data.IsUnique)
				{
					return;
				}

				// If the bit is being turned on, validate there are no duplicates
				//
				if (value)
				{
					ValidateUnique();
				}

				_data.IsUnique = value;
			}
		}

		public virtual BStory this[string name]
		{
			// Returns the first item whose Props.ObjectName equals name ignoring case, scanning in
			// list order, and null when none matches.
			get
			{
				for (int i = 0, c = _data.Count; i < c; i++)
				{
					if (string.Compare(name, _data.Items[i].Props.ObjectName, true) == 0)
						return _data.Items[i];
				}
				return null;
			}
		}

		public virtual BStory  this[int index]
		{
			get
			{
				if (index < 0)
				{
					throw new BaseArgumentOutOfRangeException("index", index, "Index cannot be negative");
				}
				else if (index >= _data.Count)
				{
					throw new BaseArgumentOutOfRangeException("index", index, "Index must be less than the list count");
				}

				return _data.Items[index];
			}
			// With IsUnique on, writing the item already at this index is allowed. Writing one
			// held at another index throws NotSupportedException before the slot changes.
			set
			{
				if (index < 0)
				{
					throw new BaseArgumentOutOfRangeException("index", index, "Index cannot be negative");
				}
				else if (index >= _data.Count)
				{
					throw new BaseArgumentOutOfRangeException("index", index, "Index must be less than the list count");
				}

				// If we're inserting, validate the new item isn't already in the collection
				//
				if (_data.IsUnique)
				{
					ValidateUnique(value, index);
				}

				_data.Items[index] = value;
			}
		}

		/// <summary>
		/// Returns the shared Data, so a read-only wrapper made from this list locks on the same
		/// object.
		/// </summary>
		public object SyncRoot
		{
			get { return _data; }
		}

		/// <summary>
		/// Returns the slot the item went into. The post-increment yields the old Count, so adding
		/// to a list of 3 stores at index 3, returns 3 and leaves Count at 4.
		/// </summary>
		public virtual int Add(BStory  value)
		{
			// If we're inserting, validate the new item isn't already in the collection
			//
			if (_data.IsUnique)
			{
				ValidateUnique(value);
			}

			int index = _data.Count;

			// Validate we have room to add
			//
			if (index == _data.Items.Length)
			{
				// Growth doubles the array: a full 16-slot array becomes 32 slots before the
				// store.
				_data.EnsureCapacity(index + 1);
			}

			_data.Items[index] = value;

			return _data.Count++;
		}

		public virtual void AddRange(StoryList collection)
		{
			if (collection == null)
			{
				throw new BaseArgumentNullException("collection");
			}

			AddRange(collection._data.Items, collection.Count);
		}

		public virtual void AddRange(BStory [] array)
		{
			if (array == null)
			{
				throw new BaseArgumentNullException("array");
			}

			AddRange(array, array.Length);
		}

		/// <summary>
		/// Searches only the used slots, so the items must already be ordered by the same comparer.
		/// A miss returns the bitwise complement of the insertion point, a negative number.
		/// </summary>
		public int BinarySearch(BStory  value, IComparer comparer)
		{
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}

		/// <summary>
		/// Checks run in order: negative index, negative count, then a range running past Count.
		/// Index 2 with count 3 on a 4-item list fails the last check.
		/// </summary>
		public int BinarySearch(int index, int count, BStory  value, IComparer comparer)
		{
			if (index < 0)
			{
				throw new BaseArgumentOutOfRangeException("index", index, "Index cannot be negative");
			}
			else if (count < 0)
			{
				throw new BaseArgumentOutOfRangeException("count", count, "Count cannot be negative");
			}
			else if (index + count > _data.Count)
			{
				throw new ArgumentException("Index and count do not denote a valid range in the StoryList");
			}

			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		public virtual void Clear()
		{
			if (_data.Count == 0)
			{
				// Nothing to clear if the list is already empty
				//
				return;
			}

			// Nulls the used slots so the array drops its references, but keeps the current
			// capacity.
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}

		public virtual object Clone()
		{
			// Makes a shallow copy: the new array holds the same BStory references, is sized to
			// the count, and carries IsUnique over.
			StoryList list = new StoryList(_data.Count);
			Array.Copy(_data.Items, 0, list._data.Items, 0, _data.Count);
			list._data.Count = _data.Count;
			list._data.IsUnique = _data.IsUnique;
			return list;
		}

		public bool Contains(BStory  value)
		{
			return IndexOf(value) >= 0;
		}

		/// <summary>
		/// Deep copy: each non-null item is replaced by its own Clone result, and null slots stay
		/// null. Unlike Clone, IsUnique is not carried over, so the copy starts with it off.
		/// </summary>
		public StoryList Copy()
		{
			int count = _data.Count;

			StoryList list = new StoryList(count);

			BStory [] srcItems = _data.Items;
			BStory [] dstItems = list._data.Items;

			for (int i = 0; i < count; i++)
			{
				if ((object)srcItems[i] != null)
				{
					dstItems[i] = (BStory ) srcItems[i].Clone();
				}
			}
			list._data.Count = count;
			return list;
		}

		public void CopyTo(BStory [] array)
		{
			((ICollection)this).CopyTo(array, 0);
		}

		public void CopyTo(BStory [] array, int arrayIndex)
		{
			((ICollection)this).CopyTo(array, arrayIndex);
		}

		/// <summary>
		/// Validation happens before the copy, so a bad target throws before anything is written.
		/// </summary>
		void ICollection.CopyTo(Array array, int arrayIndex)
		{
			_data.ValidateCopyTo(array, arrayIndex);

			Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}

		/// <summary>
		/// The enumerator shares this list's Data and remembers the Count at creation.
		/// </summary>
		public IStoryEnumerator GetEnumerator()
		{
			return new Enumerator(_data);
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return (IEnumerator)GetEnumerator();
		}

		/// <summary>
		/// Null is matched by casting slots to object, so only null slots count; other values are
		/// matched with the == operator as declared for BStory. The first match in list order wins,
		/// and -1 means absent.
		/// </summary>
		public int IndexOf(BStory  value)
		{
			int count = _data.Count;

			BStory [] items = _data.Items;

			if (value == null)
			{
				for (int i = 0; i < count; i++)
				{
					if ((object)items[i] == null)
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

		/// <summary>
		/// An index equal to Count appends; anything beyond it throws.
		/// </summary>
		public virtual void Insert(int index, BStory  value)
		{
			int count = _data.Count;

			if (index < 0)
			{
				throw new BaseArgumentOutOfRangeException("index", index, "Index cannot be negative");
			}

			if (index > count)
			{
				throw new BaseArgumentOutOfRangeException("index", index, 
					"Index must either be less than or equal to the list count");
			}

			// If we're inserting, validate the new item isn't already in the collection
			//
			if (_data.IsUnique)
			{
				ValidateUnique(value);
			}

			if (count == _data.Items.Length)
			{
				_data.EnsureCapacity(count + 1);
			}
			// Shifts the tail up one slot: with Count 3 and index 1, items 1 and 2 move to slots 2
			// and 3, leaving slot 1 free.
			if (index < count)
			{
				Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
			}
			_data.Items[index] = value;
			_data.Count++;
		}

		void IList.Insert(int index, object value)
		{
			Insert(index, (BStory ) value);
		}

		/// <summary>
		/// The wrapper shares the source's Data, so later changes to the source show through it,
		/// while its own mutators throw NotSupportedException.
		/// </summary>
		public static StoryList ReadOnly(StoryList collection)
		{
			if (collection == null)
			{
				throw new BaseArgumentNullException("collection");
			}

			return new ReadOnlyList(collection._data);
		}

		/// <summary>
		/// Removes only the first match; absent values are ignored without error.
		/// </summary>
		public void Remove(BStory  value)
		{
			int index = IndexOf(value);
			if (index >= 0)
			{
				RemoveAt(index);
			}
		}

		public virtual void RemoveAt(int index)
		{
			if (index < 0)
			{
				throw new BaseArgumentOutOfRangeException("index", index, "Index cannot be negative");
			}

			if (index >= _data.Count)
			{
				throw new BaseArgumentOutOfRangeException("index", index, 
					"Index must be less than the list count");
			}

			// Count is lowered first so it names the last used slot. With Count 4 and index 1,
			// Count becomes 3, items 2 and 3 move down to slots 1 and 2, and slot 3 is nulled.
			--_data.Count;

			int count = _data.Count;
			BStory [] items = _data.Items;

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
				throw new BaseArgumentOutOfRangeException("index", index, "Index cannot be negative");
			}

			if (count < 0)
			{
				throw new BaseArgumentOutOfRangeException("count", count, "Count cannot be negative");
			}

			if (index + count > _data.Count)
			{
				throw new ArgumentException("Index and count do not denote a valid range in the StoryList");
			}

			// A zero count passes the range check at any index up to Count and then changes
			// nothing.
			if (count == 0)
			{
				return;
			}

			// With Count 5, index 1 and count 2, Count becomes 3, items 3 and 4 move to slots 1
			// and 2, and then slots 3 and 4 are cleared.
			_data.Count -= count;

			if (index < _data.Count)
			{
				Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			}

			Array.Clear(_data.Items, _data.Count, count);
		}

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
				throw new BaseArgumentOutOfRangeException("index", index, "Index cannot be negative");
			}

			if (count < 0)
			{
				throw new BaseArgumentOutOfRangeException("count", count, "Count cannot be negative");
			}

			if (index + count > _data.Count)
			{
				throw new ArgumentException("Index and count do not denote a valid range in the StoryList");
			}

			// Ranges of 0 or 1 items are left as they are, since reversing them changes nothing.
			if (count > 1 && _data.Count > 1)
			{
				Array.Reverse(_data.Items, index, count);
			}
		}

		/// <summary>
		/// Without a comparer, Array.Sort relies on the items' own IComparable ordering.
		/// </summary>
		public virtual void Sort()
		{
			if (_data.Count > 1)
			{
				Array.Sort(_data.Items, 0, _data.Count);
			}
		}

		public virtual void Sort(IComparer comparer)
		{
			if (_data.Count > 1)
			{
				Array.Sort(_data.Items, 0, _data.Count, comparer);
			}
		}

		public virtual void Sort(int index, int count, IComparer comparer)
		{
			if (index < 0)
			{
				throw new BaseArgumentOutOfRangeException("index", index, "Index cannot be negative");
			}

			if (count < 0)
			{
				throw new BaseArgumentOutOfRangeException("count", count, "Count cannot be negative");
			}

			if (index + count > _data.Count)
			{
				throw new ArgumentException("Index and count do not denote a valid range in the StoryList");
			}

			if (count > 1 && _data.Count > 1)
			{
				Array.Sort(_data.Items, index, count, comparer);
			}
		}

		/// <summary>
		/// Returns a new array sized to Count; changing it does not touch the list.
		/// </summary>
		public BStory [] ToArray()
		{
			BStory [] items = new BStory [_data.Count];
			Array.Copy(_data.Items, items, _data.Count);
			return items;
		}

		/// <summary>
		/// Shrinks the array to Count. On an empty list, SetCapacity substitutes a 16-slot array
		/// instead of an empty one.
		/// </summary>
		public virtual void TrimToSize()
		{
			_data.SetCapacity(_data.Count);
		}

		/// <summary>
		/// Holds all list state so several wrappers can share it; slots at or beyond Count are kept
		/// null by the removal methods.
		/// </summary>
		[Serializable]
		[NotObfuscate]
		private sealed class Data
		{
			[NotObfuscate]
			public const int DefaultCapacity = 16;
			[NotObfuscate]
			public BStory [] Items;
			[NotObfuscate]
			public int Count;
			[NotObfuscate]
			public bool IsUnique;

			public Data()
			{
			}

			/// <summary>
			/// The early return for an empty list with index 0 comes before the length test.
			/// Because of that order, copying an empty list into an empty array succeeds instead of
			/// failing arrayIndex &gt;= Length.
			/// </summary>
			public void ValidateCopyTo(Array array, int arrayIndex)
			{
				if (array == null)
				{
					throw new BaseArgumentNullException("array");
				}
				else if (array.Rank > 1)
				{
					throw new ArgumentException("Cannot do a copy to on a multi-dimensional array", "array");
				}
				else if (Count == 0 && arrayIndex == 0)
				{
					// If we have nothing to copy and 0 index was specified, just no-op
					//
					return;
				}
				else if (arrayIndex < 0)
				{
					throw new BaseArgumentOutOfRangeException("arrayIndex", arrayIndex, "Array index cannot be negative");
				}
				else if (arrayIndex >= array.Length)
				{
					throw new ArgumentException("Array index must be less than array's length", "arrayIndex");
				}
				else if (Count > array.Length - arrayIndex)
				{
					throw new ArgumentException("Index not large enough to hold all of the items", "array");
				}
			}

			/// <summary>
			/// The new size is double the current length, or 16 when the array is empty, raised to
			/// min if that is still short. A 4-slot array asked for 24 goes to 24, not 8.
			/// </summary>
			public void EnsureCapacity(int min)
			{
				// Calculate the new theoretical capacity
				//
				int newCapacity = Items.Length == 0 ? DefaultCapacity : Items.Length * 2;

				// If the theoretical is less than the minimum, then use the mininum instead
				//
				if (newCapacity < min)
				{
					newCapacity = min;
				}

				// Actually change the capacity now
				//
				SetCapacity(newCapacity);
			}

			/// <summary>
			/// Only the first Count slots are copied, so a value below Count would drop items; the
			/// Capacity setter rejects that case.
			/// </summary>
			public void SetCapacity(int value)
			{
				if (value == Items.Length)
				{
					// If the sizes are the same, nothing to change
					//
					return;
				}

				if (value == 0)
				{
					// If we're setting the capacity to 0, fall back to an array of the default capacity
					//
					Items = new BStory [DefaultCapacity];
					return;
				}

				// Create the new array
				//
				BStory [] copy = new BStory [value];

				// Copy the contents of the old array into the new one, up to the count limit
				//
				Array.Copy(Items, copy, Count);

				// Update the items array with the new object
				//
				Items = copy;
			}
		}

		/// <summary>
		/// Starts before the first item. MoveNext compares the remembered Count with the live one
		/// and throws if it changed. Replacing an item through the indexer leaves Count the same
		/// and is not detected.
		/// </summary>
		[Serializable]
		private sealed class Enumerator : IStoryEnumerator, IEnumerator
		{
			private readonly Data _data;
			private int _count;
			private int _index;

			internal Enumerator(Data list)
			{
				_data = list;
				_count = list.Count;
				_index = -1;
			}

			public BStory  Current
			{
				get
				{
					// Throws before the first MoveNext and after the index has run past the last
					// used slot.
					if ((_index < 0) || (_index >= _data.Count))
					{
						throw new InvalidOperationException("Enumerator is not positioned over a valid element in its collection");
					}
					return _data.Items[_index];
				}
			}

			Object IEnumerator.Current
			{
				get { return Current; }
			}

			public bool MoveNext()
			{
				if (_count != _data.Count)
				{
					throw new InvalidOperationException("Cannot change StoryList contents while enumerating through it");
				}

				return ++_index < _count;
			}

			/// <summary>
			/// Picks up the current Count, so an enumerator can be reused after the list has
			/// changed.
			/// </summary>
			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			}
		}

		/// <summary>
		/// Every mutator throws NotSupportedException; reads go to the base class on the shared
		/// Data.
		/// </summary>
		private sealed class ReadOnlyList : StoryList
		{
			public ReadOnlyList(Data list)
				: base(list)
			{
			}

			public override int Capacity
			{
				get
				{
					return base.Capacity; // no locking required
				}
				set
				{
					throw new NotSupportedException("Cannot modify read only collection");
				}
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
				get
				{
					return base.IsUnique; // no locking required
				}
				set
				{
					throw new NotSupportedException("Cannot modify read only collection");
				}
			}

			public override BStory  this[int index]
			{
				get
				{
					return base[index]; // no locking required
				}
				set
				{
					throw new NotSupportedException("Cannot modify read only collection");
				}
			}

			public override int Add(BStory  value)
			{
				throw new NotSupportedException("Cannot modify read only collection");
			}

			public override void AddRange(StoryList value)
			{
				throw new NotSupportedException("Cannot modify read only collection");
			}

			public override void AddRange(BStory [] array)
			{
				throw new NotSupportedException("Cannot modify read only collection");
			}

			public override void Clear()
			{
				throw new NotSupportedException("Cannot modify read only collection");
			}

			public override object Clone()
			{
				// Copies the shared data into a new array and wraps it read-only again, so the
				// clone no longer follows the source.
				return new ReadOnlyList(((StoryList) base.Clone())._data);
			}

			public override void Insert(int index, BStory  value)
			{
				throw new NotSupportedException("Cannot modify read only collection");
			}

			public override void RemoveAt(int index)
			{
				throw new NotSupportedException("Cannot modify read only collection");
			}

			public override void RemoveRange(int index, int count)
			{
				throw new NotSupportedException("Cannot modify read only collection");
			}

			public override void Reverse()
			{
				throw new NotSupportedException("Cannot modify read only collection");
			}

			public override void Reverse(int index, int count)
			{
				throw new NotSupportedException("Cannot modify read only collection");
			}

			public override void Sort()
			{
				throw new NotSupportedException("Cannot modify read only collection");
			}

			public override void Sort(IComparer comparer)
			{
				throw new NotSupportedException("Cannot modify read only collection");
			}

			public override void Sort(int index, int count, IComparer comparer)
			{
				throw new NotSupportedException("Cannot modify read only collection");
			}

			public override void TrimToSize()
			{
				throw new NotSupportedException("Cannot modify read only collection");
			}
		}

		[NotObfuscate]
		private readonly Data _data;

		#region Support for IList

		/// <summary>
		/// Each IList member casts object to BStory, so a value of another type throws
		/// InvalidCastException.
		/// </summary>
		int IList.Add(object value)
		{
			return Add((BStory ) value);
		}

		bool IList.Contains(object value)
		{
			return Contains((BStory ) value);
		}

		int IList.IndexOf(object value)
		{
			return IndexOf((BStory ) value);
		}

		void IList.Remove(object value)
		{
			Remove((BStory ) value);
		}

		object IList.this[int index]
		{
			get { return this[index]; }
			set { this[index] = (BStory ) value; }
		}

		#endregion

		#region Misc functions

		private void AddRange(BStory [] value, int count)
		{
			if (count == 0)
			{
				return;
			}

			// If we're inserting, validate the new item isn't already in the collection
			//
			if (_data.IsUnique)
			{
				// Only the first count elements of the passed array are checked. Checks
				// run before any copy, so a duplicate throws with the list unchanged. Items in the
				// incoming array are compared against the list and against each other.
				for (int i = 0; i < count; i++)
				{
					ValidateUnique(value[i]);
					for (int j = 0; j < i; j++)
					{
						if (value[i] == value[j])
						{
							throw new NotSupportedException("The list is set to only contain unique values, and this item already exists in the list");
						}
					}
				}
			}

			// With Count 10 in a 16-slot array, adding 20 asks for 30; doubling gives 32, which is
			// enough.
			if (_data.Count + count > _data.Items.Length)
			{
				_data.EnsureCapacity(_data.Count + count);
			}
			Array.Copy(value, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		}

		/// <summary>
		/// Walks from the end down to index 1. IndexOf returns the first match, so for [A, B, A]
		/// the check at i = 2 finds A at 0 and throws.
		/// </summary>
		private void ValidateUnique()
		{
			BStory [] items = _data.Items;
			for (int i = _data.Count - 1; i > 0; i--)
			{
				// If the current item is found in the list and its current position is not the
				// last one where it was found, then the list already has a copy inside of it
				//
				if (IndexOf(items[i]) < i)
				{
					throw new InvalidOperationException("List already contains a duplicate value");
				}
			}
		}

		private void ValidateUnique(BStory  item)
		{
			if (IndexOf(item) >= 0)
			{
				throw new NotSupportedException("The list is set to only contain unique values, and this item already exists in the list");
			}
		}

		/// <summary>
		/// Used for indexed writes, where the item may already sit at the target index because that
		/// slot is being overwritten. With [A, B], writing B at 1 passes and writing A at 1 throws.
		/// </summary>
		private void ValidateUnique(BStory  item, int index)
		{
			int existing = IndexOf(item);
			if (existing >= 0)
			{
				if (existing != index)
				{
					throw new NotSupportedException("The list is set to only contain unique values, and this item already exists in the list");
				}
			}
		}

		#endregion
	}
}
