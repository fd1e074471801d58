/*
 * Keeps a growable list of Poly3 items in one Data record that holds the backing array, the live
 * count and a uniqueness flag, and offers bounds-checked access, insertion, removal, search, sort
 * and copying. Mutating members validate indices first. When IsUnique is set, they then run an
 * IndexOf-based duplicate check before touching the array, and they grow storage through
 * Data.EnsureCapacity, which doubles the length. The enumerator and the read-only wrapper hold the
 * same Data instance as the list they come from, so they see its later changes. The untyped IList
 * members cast to Poly3 and forward to the typed ones.
 */
using System;
using System.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Geo3D;

namespace Brivelin.CyMath.Collections
{
	[Serializable]
	public class Poly3List : IPoly3List
	{
		/// <summary>
		/// Holds all list state. It is shared by reference with enumerators and read-only wrappers
		/// built from this list, and it is also returned as SyncRoot.
		/// </summary>
		[NineRays.Obfuscator.NotObfuscate()]private readonly Data _data;

		/// <summary>
		/// Wraps an existing Data without copying it; MyReadOnly uses this so the wrapper and its
		/// source see the same items.
		/// </summary>
		private Poly3List(Data data)
		{
			_data = data;
		}

		public Poly3List()
		{
			_data = new Data();
			_data.Items = new Poly3[Data.DEFAULT_CAPACITY];
		}

		/// <summary>
		/// A capacity of 0 is accepted and gives an empty array; the first Add then grows it to
		/// DEFAULT_CAPACITY (16), because EnsureCapacity(1) sees a length of 0.
		/// </summary>
		public Poly3List(int capacity)
		{
			if (capacity < 0)
			{
				throw new BaseArgumentOutOfRangeException("capacity", capacity, Strings.NonNegative);
			}

			_data = new Data();
			_data.Items = new Poly3[capacity];
		}

		/// <summary>
		/// Sizes the new array exactly to the source's Count and copies only its used slots as
		/// references. The new list starts non-unique, so no duplicate check runs.
		/// </summary>
		public Poly3List(Poly3List collection)
		{
			if (collection == null)
			{
				throw new BaseArgumentNullException("collection");
			}

			_data = new Data();
			_data.Items = new Poly3[collection.Count];
			AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Element references are copied as they are; the new list is not unique, so nulls and
		/// duplicates are accepted.
		/// </summary>
		public Poly3List(Poly3[] array)
		{
			if (array == null)
			{
				throw new BaseArgumentNullException("array");
			}

			_data = new Data();
			_data.Items = new Poly3[array.Length];
			AddRange(array, array.Length);
		}

		/// <summary>
		/// Creates one new Poly3 per source item from that item and defaultZ, then copies the
		/// source's IsUnique flag without running a duplicate check.
		/// </summary>
		public Poly3List(Poly2List collection, double defaultZ)
		{
			if (collection == null)
			{
				throw new BaseArgumentNullException("collection");
			}

			_data = new Data();
			_data.Items = new Poly3[collection.Count];
			for (int i = 0; i != collection.Count; ++i)
			{
				_data.Items[i] = new Poly3(collection[i], defaultZ);
			}
			_data.Count = collection.Count;
			_data.IsUnique = collection.IsUnique;
		}

		public Poly3List(Poly2List collection) : this(collection, 0)
		{
		}

		public virtual int Capacity
		{
			get
			{
				return _data.Items.Length;
			}
			set
			{
				// Shrinking below Count would drop items, so it is refused; a value equal to Count
				// is allowed.
				if (value < _data.Count)
				{
					throw new BaseArgumentOutOfRangeException("value", value, Strings.SmallerCapacity);
				}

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

		public virtual bool IsUnique
		{
			get
			{
				return _data.IsUnique;
			}
			set
			{
				// Turning the flag on first scans the existing items and throws if any repeat,
				// which leaves the flag unchanged; turning it off needs no check.
				if (value == _data.IsUnique)
				{
					return;
				}
				if (value)
				{
					CheckUniqueness();
				}
				_data.IsUnique = value;
			}
		}

		public virtual Poly3 this[int index]
		{
			get
			{
				if (index < 0)
				{
					throw new BaseArgumentOutOfRangeException("index", index, Strings.NonNegative);
				}

				if (index >= _data.Count)
				{
					throw new BaseArgumentOutOfRangeException("index", index, Strings.TooBig);
				}

				return _data.Items[index];
			}
			set
			{
				if (index < 0)
				{
					throw new BaseArgumentOutOfRangeException("index", index, Strings.NonNegative);
				}

				if (index >= _data.Count)
				{
					throw new BaseArgumentOutOfRangeException("index", index, Strings.TooBig);
				}

				// Passing the index lets an item be written back into its own slot without
				// tripping the duplicate check.
				if (_data.IsUnique)
				{
					CheckUniqueness(value, index);
				}

				_data.Items[index] = value;
			}
		}

		object IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				this[index] = (Poly3)value;
			}
		}

		/// <summary>
		/// Returns the shared Data, so a read-only wrapper and its source lock on the same object.
		/// </summary>
		public object SyncRoot
		{
			get
			{
				return _data;
			}
		}

		/// <summary>
		/// Returns the slot the item went into, because the post-increment yields the old count.
		/// Growth happens only when the array is full; for example, the 17th Add on a 16-slot array
		/// grows it to 32.
		/// </summary>
		public virtual int Add(Poly3 value)
		{
			if (_data.IsUnique)
			{
				CheckUniqueness(value);
			}

			int index = _data.Count;
			if (index == _data.Items.Length)
			{
				_data.EnsureCapacity(index + 1);
			}

			_data.Items[index] = value;
			return _data.Count++;
		}

		int IList.Add(object value)
		{
			return Add((Poly3)value);
		}

		public virtual void AddRange(Poly3List collection)
		{
			if (collection == null)
			{
				throw new BaseArgumentNullException("collection");
			}

			AddRange(collection._data.Items, collection.Count);
		}

		public virtual void AddRange(Poly3[] array)
		{
			if (array == null)
			{
				throw new BaseArgumentNullException("array");
			}

			AddRange(array, array.Length);
		}

		public int BinarySearch(Poly3 value, IComparer comparer)
		{
			// Searches only the used slots. As with Array.BinarySearch, the range must already be
			// sorted by comparer, and a negative result is the bitwise complement of the insertion
			// point.
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}

		public int BinarySearch(int index, int count, Poly3 value, IComparer comparer)
		{
			if (index < 0)
			{
				throw new BaseArgumentOutOfRangeException("index", index, Strings.NonNegative);
			}

			if (count < 0)
			{
				throw new BaseArgumentOutOfRangeException("count", count, Strings.NonNegative);
			}

			// index + count may equal Count, so an empty range at the end is valid.
			if (index + count > _data.Count)
			{
				throw new BaseArgumentException(Strings.BadCountOffset);
			}

			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		public virtual void Clear()
		{
			if (_data.Count == 0)
			{
				return;
			}

			// Nulls only the used slots so the array drops its references; the capacity is kept.
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}

		public virtual object Clone()
		{
			// Makes a shallow copy: an array sized to Count holding the same item references, plus
			// the IsUnique flag.
			Poly3List clone = new Poly3List(_data.Count);
			Array.Copy(_data.Items, 0, clone._data.Items, 0, _data.Count);
			clone._data.Count = _data.Count;
			clone._data.IsUnique = _data.IsUnique;
			return clone;
		}

		public bool Contains(Poly3 value)
		{
			return IndexOf(value) >= 0;
		}

		bool IList.Contains(object value)
		{
			return Contains((Poly3)value);
		}

		public Poly3List Copy()
		{
			// Makes a deep copy: each non-null item is replaced by its Clone() result and null
			// slots stay null. The new list's IsUnique stays at its default of false.
			int nCount = this.Count;

			Poly3List clone = new Poly3List(nCount);
			Poly3[] sourceItems = this._data.Items;
			Poly3[] destItems = clone._data.Items;
			for (int i = 0; i < nCount; ++i)
			{
				if (sourceItems[i] != null)
				{
					destItems[i] = (Poly3)sourceItems[i].Clone();
				}
			}
			clone._data.Count = nCount;
			return clone;
		}

		public void CopyTo(Poly3[] array)
		{
			((ICollection)this).CopyTo(array, 0);
		}

		public void CopyTo(Poly3[] array, int arrayIndex)
		{
			((ICollection)this).CopyTo(array, arrayIndex);
		}

		void ICollection.CopyTo(Array array, int arrayIndex)
		{
			// Only validates the target array and offset here; nothing is resized.
			_data.EnsureCapacity(array, arrayIndex);
			Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}

		public IPoly3Enumerator GetEnumerator()
		{
			// The enumerator gets the shared Data, so it reads items live rather than from a
			// snapshot.
			return new Enumerator(_data);
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}

		public int IndexOf(Poly3 value)
		{
			int count = _data.Count;
			Poly3[] items = _data.Items;
			// Null is matched in a separate loop; other values are compared with the == operator.
			// The first match wins and -1 means none, so every uniqueness check costs a linear
			// scan.
			if (value == null)
			{
				for (int i = 0; i < count; ++i)
				{
					if (items[i] == null)
					{
						return i;
					}
				}
			}
			else
			{
				for (int i = 0; i < count; ++i)
				{
					if (value == items[i])
					{
						return i;
					}
				}
			}

			return -1;
		}

		int IList.IndexOf(object value)
		{
			return IndexOf((Poly3)value);
		}

		public virtual void Insert(int index, Poly3 value)
		{
			int count = _data.Count;
			if (index < 0)
			{
				throw new BaseArgumentOutOfRangeException("index", index, Strings.NonNegative);
			}

			if (index > count)
			{
				throw new BaseArgumentOutOfRangeException("index", index, Strings.InsertBadIndex);
			}

			if (_data.IsUnique)
			{
				CheckUniqueness(value);
			}

			// Grows before shifting so the shift has room. For example, inserting at index 2 into
			// 5 items moves items 2..4 to 3..5 and then writes slot 2; index == count appends with
			// no shift.
			if (count == _data.Items.Length)
			{
				_data.EnsureCapacity(count + 1);
			}

			if (index < count)
			{
				Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
			}

			_data.Items[index] = value;
			++_data.Count;
		}

		void IList.Insert(int index, object value)
		{
			Insert(index, (Poly3)value);
		}

		public static Poly3List ReadOnly(Poly3List collection)
		{
			if (collection == null)
			{
				throw new BaseArgumentNullException("collection");
			}

			// The wrapper shares this list's Data, so later changes to the source show through it
			// while its own mutators throw.
			return new MyReadOnly(collection._data);
		}

		public void Remove(Poly3 value)
		{
			// Removes only the first match and does nothing when there is none.
			int index = IndexOf(value);
			if (index >= 0)
			{
				RemoveAt(index);
			}
		}

		void IList.Remove(object value)
		{
			Remove((Poly3)value);
		}

		public virtual void RemoveAt(int index)
		{
			if (index < 0)
			{
				throw new BaseArgumentOutOfRangeException("index", index, Strings.NonNegative);
			}

			if (index >= _data.Count)
			{
				throw new BaseArgumentOutOfRangeException("index", index, Strings.TooBig);
			}

			Data data = _data;
			// Count is decremented first, later items shift down one, and the vacated last slot is
			// nulled. For example, with 4 items and index 1, items 2..3 move to 1..2 and slot 3 is
			// cleared.
			int newCount = --data.Count;

			Poly3[] items = _data.Items;
			if (index < newCount)
			{
				Array.Copy(items, index + 1, items, index, newCount - index);
			}
			items[newCount] = null;
		}

		public virtual void RemoveRange(int index, int count)
		{
			if (index < 0)
			{
				throw new BaseArgumentOutOfRangeException("index", index, Strings.NonNegative);
			}

			if (count < 0)
			{
				throw new BaseArgumentOutOfRangeException("count", count, Strings.NonNegative);
			}

			if (index + count > _data.Count)
			{
				throw new BaseArgumentException(Strings.BadCountOffset);
			}

			if (count == 0)
			{
				return;
			}

			// For example, with Count 10, index 2 and count 3, Count becomes 7, items 5..9 move to
			// 2..6, and slots 7..9 are then cleared.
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
				throw new BaseArgumentOutOfRangeException("index", index, Strings.NonNegative);
			}

			if (count < 0)
			{
				throw new BaseArgumentOutOfRangeException("count", count, Strings.NonNegative);
			}

			if (index + count > _data.Count)
			{
				throw new BaseArgumentException(Strings.BadCountOffset);
			}

			// Ranges of fewer than two items are left as they are.
			if (count < 2 || _data.Count < 2)
			{
				return;
			}

			Array.Reverse(_data.Items, index, count);
		}

		public virtual void Sort()
		{
			if (_data.Count > 1)
			{
				// Without a comparer, Array.Sort uses the items' own IComparable ordering.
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
				throw new BaseArgumentOutOfRangeException("index", index, Strings.NonNegative);
			}

			if (count < 0)
			{
				throw new BaseArgumentOutOfRangeException("count", count, Strings.NonNegative);
			}

			if (index + count > _data.Count)
			{
				throw new BaseArgumentException(Strings.BadCountOffset);
			}

			if (count < 2 || _data.Count < 2)
			{
				return;
			}

			Array.Sort(_data.Items, index, count, comparer);
		}

		public Poly3[] ToArray()
		{
			Poly3[] newArray = new Poly3[_data.Count];
			Array.Copy(_data.Items, newArray, _data.Count);
			return newArray;
		}

		public virtual void TrimToSize()
		{
			// When Count is 0 and the array is not already empty, SetCapacity installs a fresh
			// 16-slot array instead of an empty one.
			_data.SetCapacity(_data.Count);
		}

		public void Translate(Vector3 translation)
		{
			// Moves each item in place through its own Translate. The enumerator throws if the
			// count changes during the loop.
			IPoly3Enumerator items = GetEnumerator();
			while (items.MoveNext())
			{
				items.Current.Translate(translation);
			}
		}
		//
		// Private Methods.
		//

		private void AddRange(Poly3[] items, int itemsCount)
		{
			// An empty batch returns before any check or growth.
			if (itemsCount == 0)
			{
				return;
			}

			// Checks the whole batch before copying anything, so a duplicate leaves the list
			// unchanged. Each incoming item is compared with the list and with the earlier items
			// of the batch.
			if (_data.IsUnique)
			{
				// Should be thread safe, because 1) items[i] is always unique in loop, and 2) individual
				// calls to IndexOf() are expected to be thread safe but they are not affected by general
				// items collection thread safety.
				for (int i = 0; i < itemsCount; ++i)
				{
					CheckUniqueness(items[i]);
					for (int j = 0; j < i; ++j)
					{
						if (items[j] == items[i])
						{
							throw new BaseNotSupportedException(Strings.ItemWasAlreadyAddedBeforeToUniqueSet);
						}
					}
				}
			}

			// Grows to at least the combined count; for example, 16 slots holding 10 items plus 20
			// new ones gives max(32, 30) = 32.
			if (_data.Count + itemsCount > _data.Items.Length)
			{
				_data.EnsureCapacity(_data.Count + itemsCount);
			}

			Array.Copy(items, 0, _data.Items, _data.Count, itemsCount);
			_data.Count += itemsCount;
		}

		/// <summary>
		/// Walks down from the last item. IndexOf returns the first match, so a result below i
		/// means an earlier equal item exists, and index 0 needs no check. This overload throws
		/// InvalidOperationException, unlike the others.
		/// </summary>
		private void CheckUniqueness()
		{
			Poly3[] items = _data.Items;
			// For thread safety, do nested loops as IndexOf() could access the same item data.
			for (int i = _data.Count - 1; i > 0; --i)
			{
				if (IndexOf(items[i]) < i)
				{
					throw new InvalidOperationException(Strings.ItemsNotUnique);
				}
			}
		}

		/// <summary>
		/// Used before adding a new item: any existing match is rejected, including an existing
		/// null when the item is null.
		/// </summary>
		private void CheckUniqueness(Poly3 item)
		{
			if (IndexOf(item) >= 0)
			{
				throw new BaseNotSupportedException(Strings.ItemWasAlreadyAddedBeforeToUniqueSet);
			}
		}

		/// <summary>
		/// Used when overwriting slot itemIndex: a match at that same slot is the item being
		/// replaced, so only a match elsewhere throws.
		/// </summary>
		private void CheckUniqueness(Poly3 item, int itemIndex)
		{
			int index = IndexOf(item);
			if (index >= 0)
			{
				if (index != itemIndex)
				{
					throw new BaseNotSupportedException(Strings.ItemWasAlreadyAddedBeforeToUniqueSet);
				}
				// Nothing has changed.
			}
		}

		//
		// Nested Classes.
		//

		[Serializable()]
		[NineRays.Obfuscator.NotObfuscate()]
		private sealed class Data
		{
			/// <summary>
			/// Items may be longer than Count; Clear and the removal methods keep the slots from
			/// Count onward null.
			/// </summary>
			[NineRays.Obfuscator.NotObfuscate()]public const int DEFAULT_CAPACITY = 16;
			[NineRays.Obfuscator.NotObfuscate()]public Poly3[] Items;
			[NineRays.Obfuscator.NotObfuscate()]public int Count;
			[NineRays.Obfuscator.NotObfuscate()]public bool IsUnique;

			public Data()
			{
			}

			/// <summary>
			/// Only validates a CopyTo target: it rejects null and multidimensional arrays, then
			/// checks the offset and the room for Count items. An empty list at offset 0 skips the
			/// remaining checks.
			/// </summary>
			public void EnsureCapacity(Array array, int arrayIndex)
			{
				if (array == null)
				{
					throw new BaseArgumentNullException("array");
				}

				if (array.Rank > 1)
				{
					throw new BaseArgumentException(Strings.MultidimensionalNotSupported, "array");
				}

				if (arrayIndex == 0 && this.Count == 0)
				{
					return;
				}

				if (arrayIndex < 0)
				{
					throw new BaseArgumentOutOfRangeException("arrayIndex", arrayIndex, Strings.NonNegative);
				}

				if (arrayIndex >= array.Length)
				{
					throw new BaseArgumentException(Strings.InvalidOffset, "arrayIndex");
				}

				if (this.Count > array.Length - arrayIndex)
				{
					throw new BaseArgumentException(Strings.BadCountOffset, "array");
				}

			}

			public void EnsureCapacity(int min)
			{
				// Doubles the current length, or starts at 16 when it is empty, and takes min if
				// that is larger; for example, length 16 with min 40 gives 40.
				int newLength = Items.Length == 0 ? DEFAULT_CAPACITY : Items.Length * 2;
				if (newLength < min)
				{
					newLength = min;
				}

				SetCapacity(newLength);
			}

			public void SetCapacity(int value)
			{
				if (value == Items.Length)
				{
					return;
				}

				// A request for 0 allocates DEFAULT_CAPACITY slots instead; the case where the
				// array is already empty returns above.
				if (value == 0)
				{
					Items = new Poly3[DEFAULT_CAPACITY];
					return;
				}

				// Copies only the first Count items, so callers must pass a value of at least
				// Count, as the Capacity setter and TrimToSize do.
				Poly3[] newArray = new Poly3[value];

				Array.Copy(Items, newArray, Count);
				Items = newArray;
			}
		}

		[Serializable()]
		private sealed class Enumerator : IPoly3Enumerator
		{
			/// <summary>
			/// Starts before the first item at -1. _count records Count at creation or Reset, and
			/// MoveNext compares it with the live count.
			/// </summary>
			private readonly Data _data;
			private int _count;
			private int _index;

			internal Enumerator(Data data)
			{
				_data = data;
				_count = data.Count;
				_index = -1;
			}

			public Poly3 Current
			{
				get
				{
					// Throws before the first MoveNext and after the end, bounding the index by
					// the live count.
					if (_index < 0 || _index >= _data.Count)
					{
						throw new InvalidOperationException(Strings.EnumNotStarted);
					}
					return _data.Items[_index];
				}
			}

			// ReSharper disable RedundantPropertyDefinition
			object IEnumerator.Current
			{
				get
				{
					return this.Current;
				}
			}
			// ReSharper restore RedundantPropertyDefinition

			public bool MoveNext()
			{
				if (_count != _data.Count)
				{
					throw new InvalidOperationException(Strings.CollectionModified);
				}
				// Past the end the index keeps increasing, so every further call returns false.
				return ++_index < _count;
			}

			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			}
		}

		/// <summary>
		/// Overrides the list-changing members to throw NotSupported, while reads pass through to
		/// the shared Data.
		/// </summary>
		sealed class MyReadOnly : Poly3List
		{
			public MyReadOnly(Data data)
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
					throw new BaseNotSupportedException(Strings.ReadOnly);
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
					throw new BaseNotSupportedException(Strings.ReadOnly);
				}
			}

			public override Poly3 this[int index]
			{
				get
				{
					return base[index];
				}
				set
				{
					throw new BaseNotSupportedException(Strings.ReadOnly);
				}
			}

			public override int Add(Poly3 value)
			{
				throw new BaseNotSupportedException(Strings.ReadOnly);
			}

			public override void AddRange(Poly3List collection)
			{
				throw new BaseNotSupportedException(Strings.ReadOnly);
			}

			public override void AddRange(Poly3[] array)
			{
				throw new BaseNotSupportedException(Strings.ReadOnly);
			}

			public override object Clone()
			{
				// Clones into a fresh Data and wraps that, so the copy stays read-only but no
				// longer follows the source's changes.
				return new MyReadOnly(((Poly3List)base.Clone())._data);
			}

			public override void Clear()
			{
				throw new BaseNotSupportedException(Strings.ReadOnly);
			}

			public override void Insert(int index, Poly3 value)
			{
				throw new BaseNotSupportedException(Strings.ReadOnly);
			}

			public override void RemoveAt(int index)
			{
				throw new BaseNotSupportedException(Strings.ReadOnly);
			}

			public override void RemoveRange(int index, int count)
			{
				throw new BaseNotSupportedException(Strings.ReadOnly);
			}

			public override void Reverse()
			{
				throw new BaseNotSupportedException(Strings.ReadOnly);
			}

			public override void Reverse(int index, int count)
			{
				throw new BaseNotSupportedException(Strings.ReadOnly);
			}

			public override void Sort()
			{
				throw new BaseNotSupportedException(Strings.ReadOnly);
			}

			public override void Sort(IComparer comparer)
			{
				throw new BaseNotSupportedException(Strings.ReadOnly);
			}

			public override void Sort(int index, int count, IComparer comparer)
			{
				throw new BaseNotSupportedException(Strings.ReadOnly);
			}

			public override void TrimToSize()
			{
				throw new BaseNotSupportedException(Strings.ReadOnly);
			}
		}
	}
}
