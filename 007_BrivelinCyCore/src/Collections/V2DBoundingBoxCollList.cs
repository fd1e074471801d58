/*
 * A growable list of V2DBoundingBox references, backed by an array whose used length is tracked
 * apart from its capacity, with an optional mode that rejects equal elements. All state lives in a
 * nested Data object holding the array, the count and the uniqueness flag. The list, its
 * enumerators and any read-only view made by ReadOnly point at the same Data, so a change made
 * through the list is seen by each of them. Mutating methods check their arguments, run the
 * uniqueness check when IsUnique is set, grow the array through Data.EnsureCapacity, and then
 * shift or copy elements with Array.Copy. The object-typed IList and ICollection members cast
 * their arguments and forward to the typed members.
 */
namespace Brivelin.CyCore.Collections
{
	using NineRays.Obfuscator;
	[System.Serializable]
	public class V2DBoundingBoxCollList: IV2DBoundingBoxCollList, IV2DBoundingBoxCollection, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable, System.ICloneable
	{
		//-------------------------------------------START-Obfuscation--------------
		[NotObfuscate]
		//------------------------------------------FINISH-Obfuscation--------------
		private readonly Data _data;
		/// <summary>
		/// Wraps an existing Data without copying it, so the new instance and the source share one
		/// array, count and flag. ReadOnly and the read-only subclass rely on this.
		/// </summary>
		private V2DBoundingBoxCollList(Data data)
		{
			_data = data;
		}
		/// <summary>
		/// Starts with 16 slots (Data.DefaultCapacity) and with IsUnique false.
		/// </summary>
		public V2DBoundingBoxCollList()
		{
			_data = new Data();
			_data.Items = new Brivelin.CyCore.V2D.V2DBoundingBox[Data.DefaultCapacity];
		}
		/// <summary>
		/// A capacity of 0 is allowed and gives an empty array. The first Add then grows it to 16
		/// through EnsureCapacity.
		/// </summary>
		public V2DBoundingBoxCollList(int capacity)
		{
			if (capacity < 0)
			{
				throw new System.ArgumentOutOfRangeException(A.UA.L(41131), capacity, A.UA.L(40641));
			}
			_data = new Data();
			_data.Items = new Brivelin.CyCore.V2D.V2DBoundingBox[capacity];
		}
		/// <summary>
		/// Allocates exactly collection.Count slots and copies the element references. The new list
		/// starts with IsUnique false, so no uniqueness check runs and the source's flag is not
		/// carried over.
		/// </summary>
		public V2DBoundingBoxCollList(V2DBoundingBoxCollList collection)
		{
			if (collection == null)
			{
				throw new System.ArgumentNullException(A.UA.L(35415));
			}
			_data = new Data();
			_data.Items = new Brivelin.CyCore.V2D.V2DBoundingBox[collection.Count];
			AddRange(collection._data.Items, collection.Count);
		}
		/// <summary>
		/// Copies the references in array into a list sized to array.Length. As with the
		/// list-copying constructor, IsUnique starts false.
		/// </summary>
		public V2DBoundingBoxCollList(Brivelin.CyCore.V2D.V2DBoundingBox[] array)
		{
			if (array == null)
			{
				throw new System.ArgumentNullException(A.UA.L(40765));
			}
			_data = new Data();
			_data.Items = new Brivelin.CyCore.V2D.V2DBoundingBox[array.Length];
			AddRange(array, array.Length);
		}
		/// <summary>
		/// A value below Count throws. Otherwise Data.SetCapacity reallocates, except that a value
		/// of 0 gives 16 slots rather than none.
		/// </summary>
		public virtual int Capacity
		{
			get
			{
				return _data.Items.Length;
			}
			set
			{
				if (value < _data.Count)
				{
					throw new System.ArgumentOutOfRangeException(A.UA.L(40559), value, A.UA.L(40576));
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
		/// <summary>
		/// Turning the flag on first scans the existing items and throws InvalidOperationException
		/// if two are equal, which leaves the flag unchanged. Turning it off needs no check, and
		/// setting the current value returns at once.
		/// </summary>
		public virtual bool IsUnique
		{
			get
			{
				return _data.IsUnique;
			}
			set
			{
				if (value == _data.IsUnique)
				{
					return;
				}
				if (value)
				{
					ValidateUnique();
				}
				_data.IsUnique = value;
			}
		}
		/// <summary>
		/// Only indices 0 to Count - 1 are valid, even when the array has spare slots. With
		/// IsUnique set, assigning a value equal to the element already at that index is allowed,
		/// but a value equal to any other element throws NotSupportedException.
		/// </summary>
		public virtual Brivelin.CyCore.V2D.V2DBoundingBox this[int index]
		{
			get
			{
				if (index < 0)
				{
					throw new System.ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
				}
				if (index >= _data.Count)
				{
					throw new System.ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
				}
				return _data.Items[index];
			}
			set
			{
				if (index < 0)
				{
					throw new System.ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
				}
				if (index >= _data.Count)
				{
					throw new System.ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
				}
				if (_data.IsUnique)
				{
					ValidateUnique(value, index);
				}
				_data.Items[index] = value;
			}
		}
		/// <summary>
		/// Casts to V2DBoundingBox and forwards to the typed indexer, so a value of another type
		/// throws InvalidCastException.
		/// </summary>
		object System.Collections.IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				this[index] = (Brivelin.CyCore.V2D.V2DBoundingBox)value;
			}
		}
		/// <summary>
		/// Returns the shared Data, so a read-only view and its source lock on the same object.
		/// </summary>
		public object SyncRoot
		{
			get
			{
				return _data;
			}
		}
		/// <summary>
		/// Returns the index of the new element, because Count++ yields the old count. Example:
		/// with 16 items in 16 slots, EnsureCapacity(17) doubles the array to 32, and the value
		/// goes to index 16, which is returned.
		/// </summary>
		public virtual int Add(Brivelin.CyCore.V2D.V2DBoundingBox value)
		{
			if (_data.IsUnique)
			{
				ValidateUnique(value);
			}
			int i = _data.Count;
			if (i == _data.Items.Length)
			{
				_data.EnsureCapacity(i + 1);
			}
			_data.Items[i] = value;
			return _data.Count++;
		}
		int System.Collections.IList.Add(object value)
		{
			return Add((Brivelin.CyCore.V2D.V2DBoundingBox)value);
		}
		/// <summary>
		/// Reads the other list's array and Count directly, so only its used slots are copied.
		/// </summary>
		public virtual void AddRange(V2DBoundingBoxCollList collection)
		{
			if (collection == null)
			{
				throw new System.ArgumentNullException(A.UA.L(35415));
			}
			AddRange(collection._data.Items, collection.Count);
		}
		public virtual void AddRange(Brivelin.CyCore.V2D.V2DBoundingBox[] array)
		{
			if (array == null)
			{
				throw new System.ArgumentNullException(A.UA.L(40765));
			}
			AddRange(array, array.Length);
		}
		/// <summary>
		/// Searches only the first Count items. They must already be sorted by the same comparer,
		/// and a miss returns a negative number, the bitwise complement of the insertion point.
		/// </summary>
		public int BinarySearch(Brivelin.CyCore.V2D.V2DBoundingBox value, System.Collections.IComparer comparer)
		{
			return System.Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}
		/// <summary>
		/// The range must lie within Count. Example: index 2 and count 5 with Count 6 throws
		/// ArgumentException, since 2 + 5 = 7 &gt; 6.
		/// </summary>
		public int BinarySearch(int index, int count, Brivelin.CyCore.V2D.V2DBoundingBox value, System.Collections.IComparer comparer)
		{
			if (index < 0)
			{
				throw new System.ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
			}
			if (count < 0)
			{
				throw new System.ArgumentOutOfRangeException(A.UA.L(40835), count, A.UA.L(40641));
			}
			if (index + count > _data.Count)
			{
				throw new System.ArgumentException(A.UA.L(40846));
			}
			return System.Array.BinarySearch(_data.Items, index, count, value, comparer);
		}
		/// <summary>
		/// Nulls the used slots so the array keeps no stale references, then resets Count. The
		/// capacity stays the same.
		/// </summary>
		public virtual void Clear()
		{
			if (_data.Count == 0)
			{
				return;
			}
			System.Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}
		/// <summary>
		/// Copies element references, not the elements, into a list sized to Count, and carries
		/// over IsUnique. The clone has its own Data, so later changes to either list do not reach
		/// the other.
		/// </summary>
		public virtual object Clone()
		{
			V2DBoundingBoxCollList baseList = new V2DBoundingBoxCollList(_data.Count);
			System.Array.Copy(_data.Items, 0, baseList._data.Items, 0, _data.Count);
			baseList._data.Count = _data.Count;
			baseList._data.IsUnique = _data.IsUnique;
			return baseList;
		}
		/// <summary>
		/// Goes through IndexOf, so equality is decided by the element's Equals, and null matches a
		/// null slot.
		/// </summary>
		public bool Contains(Brivelin.CyCore.V2D.V2DBoundingBox value)
		{
			return (IndexOf(value) >= 0);
		}
		bool System.Collections.IList.Contains(object value)
		{
			return Contains((Brivelin.CyCore.V2D.V2DBoundingBox)value);
		}
		/// <summary>
		/// Unlike Clone, calls Clone on each non-null element, so the new list holds its own
		/// element objects. Null entries stay null, and the result's IsUnique starts false.
		/// </summary>
		public V2DBoundingBoxCollList Copy()
		{
			int i = _data.Count;
			V2DBoundingBoxCollList result = new V2DBoundingBoxCollList(i);
			Brivelin.CyCore.V2D.V2DBoundingBox[] src = _data.Items;
			Brivelin.CyCore.V2D.V2DBoundingBox[] dst = result._data.Items;
			for (int j = 0; j < i; j++)
			{
				if (src[j] != null)
				{
					dst[j] = (Brivelin.CyCore.V2D.V2DBoundingBox)src[j].Clone();
				}
			}
			result._data.Count = i;
			return result;
		}
		public void CopyTo(Brivelin.CyCore.V2D.V2DBoundingBox[] array)
		{
			((System.Collections.ICollection)this).CopyTo(array, 0);
		}
		public void CopyTo(Brivelin.CyCore.V2D.V2DBoundingBox[] array, int arrayIndex)
		{
			((System.Collections.ICollection)this).CopyTo(array, arrayIndex);
		}
		/// <summary>
		/// Data.Validate throws unless array is one-dimensional and has room for Count items from
		/// arrayIndex on.
		/// </summary>
		void System.Collections.ICollection.CopyTo(System.Array array, int arrayIndex)
		{
			_data.Validate(array, arrayIndex);
			System.Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}
		/// <summary>
		/// The enumerator reads the live Data, so it sees elements replaced during the loop but
		/// fails in MoveNext once Count changes.
		/// </summary>
		public IV2DBoundingBoxEnumerator GetEnumerator()
		{
			return new Enumerator(_data);
		}
		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			return (System.Collections.IEnumerator) GetEnumerator();
		}
		/// <summary>
		/// Scans the first Count slots in order. A null value matches the first null slot. Any
		/// other value is compared with its own Equals, so that override decides what counts as
		/// equal. Returns -1 when nothing matches.
		/// </summary>
		public int IndexOf(Brivelin.CyCore.V2D.V2DBoundingBox value)
		{
			int count = _data.Count;
			Brivelin.CyCore.V2D.V2DBoundingBox[] items = _data.Items;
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
				if (value.Equals(items[i]))
				{
					return i;
				}
			}
			return -1;
		}
		int System.Collections.IList.IndexOf(object value)
		{
			return IndexOf((Brivelin.CyCore.V2D.V2DBoundingBox)value);
		}
		/// <summary>
		/// index may equal Count, which appends. Example: with Count 3, index 1 moves items 1 and 2
		/// to slots 2 and 3 before the value is written at 1. The uniqueness check and any growth
		/// happen before the shift, so a rejected value leaves the list unchanged.
		/// </summary>
		public virtual void Insert(int index, Brivelin.CyCore.V2D.V2DBoundingBox value)
		{
			int count = _data.Count;
			if (index < 0)
			{
				throw new System.ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
			}
			if (index > count)
			{
				throw new System.ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40776));
			}
			if (_data.IsUnique)
			{
				ValidateUnique(value);
			}
			if (count == _data.Items.Length)
			{
				_data.EnsureCapacity(count + 1);
			}
			if (index < count)
			{
				System.Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
			}
			_data.Items[index] = value;
			_data.Count++;
		}
		void System.Collections.IList.Insert(int index, object value)
		{
			Insert(index, (Brivelin.CyCore.V2D.V2DBoundingBox)value);
		}
		/// <summary>
		/// The returned list shares this list's Data, so it reflects later changes to the source,
		/// while its own mutating members throw NotSupportedException.
		/// </summary>
		public static V2DBoundingBoxCollList ReadOnly(V2DBoundingBoxCollList collection)
		{
			if (collection == null)
			{
				throw new System.ArgumentNullException(A.UA.L(35415));
			}
			return new ReadOnlyV2DBoundingBoxCollList(collection._data);
		}
		/// <summary>
		/// Removes only the first equal element, and does nothing when none is found.
		/// </summary>
		public void Remove(Brivelin.CyCore.V2D.V2DBoundingBox value)
		{
			int index = IndexOf(value);
			if (index >= 0)
			{
				RemoveAt(index);
			}
		}
		void System.Collections.IList.Remove(object value)
		{
			Remove((Brivelin.CyCore.V2D.V2DBoundingBox)value);
		}
		/// <summary>
		/// Count is decremented first, so it becomes the index of the last used slot. Example: with
		/// Count 5 and index 1, items 2 to 4 move down to slots 1 to 3, and slot 4 is set to null.
		/// </summary>
		public virtual void RemoveAt(int index)
		{
			if (index < 0)
			{
				throw new System.ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
			}
			if (index >= _data.Count)
			{
				throw new System.ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
			}
			int count = --_data.Count;
			Brivelin.CyCore.V2D.V2DBoundingBox[] items = _data.Items;
			if (index < count)
			{
				System.Array.Copy(items, index + 1, items, index, count - index);
			}
			items[count] = null;
		}
		/// <summary>
		/// Example: with Count 10, index 2 and count 3, Count becomes 7, items 5 to 9 move into
		/// slots 2 to 6, and slots 7 to 9 are cleared. A zero count returns after the checks
		/// without touching the array.
		/// </summary>
		public virtual void RemoveRange(int index, int count)
		{
			if (index < 0)
			{
				throw new System.ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
			}
			if (count < 0)
			{
				throw new System.ArgumentOutOfRangeException(A.UA.L(40835), count, A.UA.L(40641));
			}
			if (index + count > _data.Count)
			{
				throw new System.ArgumentException(A.UA.L(40846));
			}
			if (count == 0)
			{
				return;
			}
			_data.Count -= count;
			if (index < _data.Count)
			{
				System.Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			}
			System.Array.Clear(_data.Items, _data.Count, count);
		}
		/// <summary>
		/// Reverses only the used part, so the empty slots beyond Count stay at the end.
		/// </summary>
		public virtual void Reverse()
		{
			if (_data.Count > 1)
			{
				System.Array.Reverse(_data.Items, 0, _data.Count);
			}
		}
		public virtual void Reverse(int index, int count)
		{
			if (index < 0)
			{
				throw new System.ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
			}
			if (count < 0)
			{
				throw new System.ArgumentOutOfRangeException(A.UA.L(40835), count, A.UA.L(40641));
			}
			if (index + count > _data.Count)
			{
				throw new System.ArgumentException(A.UA.L(40846));
			}
			if (count > 1 && _data.Count > 1)
			{
				System.Array.Reverse(_data.Items, index, count);
			}
		}
		/// <summary>
		/// Sorts the first Count items with the default comparer of V2DBoundingBox, so empty slots
		/// beyond Count never reach it.
		/// </summary>
		public virtual void Sort()
		{
			if (_data.Count > 1)
			{
				System.Array.Sort<Brivelin.CyCore.V2D.V2DBoundingBox>(_data.Items, 0, _data.Count);
			}
		}
		public virtual void Sort(System.Collections.IComparer comparer)
		{
			if (_data.Count > 1)
			{
				System.Array.Sort(_data.Items, 0, _data.Count, comparer);
			}
		}
		/// <summary>
		/// Uses the same range rule as BinarySearch. A range of 0 or 1 items is not passed to
		/// Array.Sort.
		/// </summary>
		public virtual void Sort(int index, int count, System.Collections.IComparer comparer)
		{
			if (index < 0)
			{
				throw new System.ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
			}
			if (count < 0)
			{
				throw new System.ArgumentOutOfRangeException(A.UA.L(40835), count, A.UA.L(40641));
			}
			if (index + count > _data.Count)
			{
				throw new System.ArgumentException(A.UA.L(40846));
			}
			if (count > 1 && _data.Count > 1)
			{
				System.Array.Sort(_data.Items, index, count, comparer);
			}
		}
		/// <summary>
		/// Returns a new array of exactly Count references, whatever the spare capacity.
		/// </summary>
		public Brivelin.CyCore.V2D.V2DBoundingBox[] ToArray()
		{
			Brivelin.CyCore.V2D.V2DBoundingBox[] result = new Brivelin.CyCore.V2D.V2DBoundingBox[_data.Count];
			System.Array.Copy(_data.Items, result, _data.Count);
			return result;
		}
		/// <summary>
		/// Shrinks the capacity to Count. When Count is 0, the array becomes 16 slots unless it is
		/// already empty, because SetCapacity treats 0 as the default capacity.
		/// </summary>
		public virtual void TrimToSize()
		{
			_data.SetCapacity(_data.Count);
		}
		/// <summary>
		/// Used by the constructors and the public AddRange overloads to copy count items from
		/// array. With IsUnique set, each incoming item is checked against the list and against
		/// earlier items of the same input, all before anything is copied, so a duplicate anywhere
		/// leaves the list unchanged. Example: input [a, b, a] throws at i = 2, when a is found at
		/// j = 0.
		/// </summary>
		private void AddRange(Brivelin.CyCore.V2D.V2DBoundingBox[] array, int count)
		{
			if (count == 0)
			{
				return;
			}
			if (_data.IsUnique)
			{
				for (int i = 0; i < count; i++)
				{
					ValidateUnique(array[i]);
					for (int j = 0; j < i; j++)
					{
						if (array[i] == null ? array[j] == null : array[i].Equals(array[j]))
						{
							throw new System.NotSupportedException(A.UA.L(41024));
						}
					}
				}
			}
			if (_data.Count + count > _data.Items.Length)
			{
				_data.EnsureCapacity(_data.Count + count);
			}
			System.Array.Copy(array, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		}
		/// <summary>
		/// Walks from the last item down to index 1. IndexOf returns the first match, so a result
		/// below i means an equal item sits earlier. Example: [a, b, a] fails at i = 2 because
		/// IndexOf(a) is 0.
		/// </summary>
		private void ValidateUnique()
		{
			Brivelin.CyCore.V2D.V2DBoundingBox[] items = _data.Items;
			for (int i = _data.Count - 1; i > 0; i--)
			{
				if (IndexOf(items[i]) < i)
				{
					throw new System.InvalidOperationException(A.UA.L(40933));
				}
			}
		}
		/// <summary>
		/// Used for incoming values: any equal item already present rejects the value.
		/// </summary>
		private void ValidateUnique(Brivelin.CyCore.V2D.V2DBoundingBox value)
		{
			if (IndexOf(value) >= 0)
			{
				throw new System.NotSupportedException(A.UA.L(41024));
			}
		}
		/// <summary>
		/// Used by the indexer setter. A match at index itself is the slot being replaced, so it is
		/// allowed.
		/// </summary>
		private void ValidateUnique(Brivelin.CyCore.V2D.V2DBoundingBox value, int index)
		{
			int existing = IndexOf(value);
			if (existing >= 0 && existing != index)
			{
				throw new System.NotSupportedException(A.UA.L(41024));
			}
		}
		//-------------------------------------------START-Obfuscation--------------
		[NotObfuscate]
		//------------------------------------------FINISH-Obfuscation--------------
		[System.Serializable]
		private sealed class Data
		{
			//-------------------------------------------START-Obfuscation--------------
			[NotObfuscate]
			//------------------------------------------FINISH-Obfuscation--------------
			public const int DefaultCapacity = 16;
			//-------------------------------------------START-Obfuscation--------------
			[NotObfuscate]
			//------------------------------------------FINISH-Obfuscation--------------
			public Brivelin.CyCore.V2D.V2DBoundingBox[] Items;
			//-------------------------------------------START-Obfuscation--------------
			[NotObfuscate]
			//------------------------------------------FINISH-Obfuscation--------------
			public int Count;
			//-------------------------------------------START-Obfuscation--------------
			[NotObfuscate]
			//------------------------------------------FINISH-Obfuscation--------------
			public bool IsUnique;
			/// <summary>
			/// Items stays null until the owning list's constructor assigns it, Count starts at 0
			/// and IsUnique starts false. The list, its read-only views and its enumerators may all
			/// hold the same instance.
			/// </summary>
			public Data()
			{
			}
			/// <summary>
			/// An empty source copied to index 0 passes, even into a zero-length array. Otherwise
			/// index must be a valid position in array and leave room for Count items. Example:
			/// length 10, index 8 and Count 3 throws, since only 2 slots remain.
			/// </summary>
			public void Validate(System.Array array, int index)
			{
				if (array == null)
				{
					throw new System.ArgumentNullException(A.UA.L(40765));
				}
				if (array.Rank > 1)
				{
					throw new System.ArgumentException(A.UA.L(127872), A.UA.L(40765));
				}
				if (index == 0 && Count == 0)
				{
					return;
				}
				if (index < 0)
				{
					throw new System.ArgumentOutOfRangeException(A.UA.L(127945), index, A.UA.L(40641));
				}
				if (index >= array.Length)
				{
					throw new System.ArgumentException(A.UA.L(127966), A.UA.L(127945));
				}
				if (Count > array.Length - index)
				{
					throw new System.ArgumentException(A.UA.L(128047), A.UA.L(40765));
				}
			}
			/// <summary>
			/// Doubles the length, or uses 16 for an empty array, and takes min if that is larger.
			/// Example: length 16 and min 17 gives 32; length 0 and min 40 gives 40.
			/// </summary>
			public void EnsureCapacity(int min)
			{
				int newCapacity = (Items.Length == 0) ? DefaultCapacity : (Items.Length * 2);
				if (newCapacity < min)
				{
					newCapacity = min;
				}
				SetCapacity(newCapacity);
			}
			/// <summary>
			/// Copies the first Count items into a new array of the requested size. A value of 0
			/// gives a fresh 16-slot array without copying. Callers reject capacities below Count,
			/// so that case is reached only when Count is 0.
			/// </summary>
			public void SetCapacity(int value)
			{
				if (value == Items.Length)
				{
					return;
				}
				if (value == 0)
				{
					Items = new Brivelin.CyCore.V2D.V2DBoundingBox[DefaultCapacity];
					return;
				}
				Brivelin.CyCore.V2D.V2DBoundingBox[] newItems = new Brivelin.CyCore.V2D.V2DBoundingBox[value];
				System.Array.Copy(Items, newItems, Count);
				Items = newItems;
			}
		}
		[System.Serializable]
		private sealed class Enumerator: IV2DBoundingBoxEnumerator, System.Collections.IEnumerator
		{
			private readonly Data _data;
			/// <summary>
			/// The Count seen at creation or at the last Reset. MoveNext compares it with the live
			/// Count.
			/// </summary>
			private int _count;
			/// <summary>
			/// -1 before the first MoveNext. Current throws while it lies outside 0 to Count - 1.
			/// </summary>
			private int _index;
			internal Enumerator(Data data)
			{
				_data = data;
				_count = data.Count;
				_index = -1;
			}
			public Brivelin.CyCore.V2D.V2DBoundingBox Current
			{
				get
				{
					if (_index < 0 || _index >= _data.Count)
					{
						throw new System.InvalidOperationException(A.UA.L(128154));
					}
					return _data.Items[_index];
				}
			}
			object System.Collections.IEnumerator.Current
			{
				get
				{
					return Current;
				}
			}
			/// <summary>
			/// Checks for a changed Count before advancing, so adding or removing an item during a
			/// loop throws on the next step. Replacing an element leaves Count unchanged and is not
			/// detected.
			/// </summary>
			public bool MoveNext()
			{
				if (_count != _data.Count)
				{
					throw new System.InvalidOperationException(A.UA.L(128239));
				}
				return ++_index < _count;
			}
			/// <summary>
			/// Takes a new snapshot of Count, so an enumerator reset after a change can be used
			/// again.
			/// </summary>
			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			}
		}
		/// <summary>
		/// Every member that would change the data, the capacity or the flag throws
		/// NotSupportedException, while reads go to the base class over the shared Data. Remove is
		/// not overridden, but it reaches the overridden RemoveAt and so throws once a match is
		/// found.
		/// </summary>
		private sealed class ReadOnlyV2DBoundingBoxCollList: V2DBoundingBoxCollList
		{
			public ReadOnlyV2DBoundingBoxCollList(Data data): base(data) {}
			public override int Capacity
			{
				get
				{
					return base.Capacity;
				}
				set
				{
					throw new System.NotSupportedException(A.UA.L(128346));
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
					throw new System.NotSupportedException(A.UA.L(128346));
				}
			}
			public override Brivelin.CyCore.V2D.V2DBoundingBox this[int index]
			{
				get
				{
					return base[index];
				}
				set
				{
					throw new System.NotSupportedException(A.UA.L(128346));
				}
			}
			public override int Add(Brivelin.CyCore.V2D.V2DBoundingBox value)
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			public override void AddRange(V2DBoundingBoxCollList collection)
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			public override void AddRange(Brivelin.CyCore.V2D.V2DBoundingBox[] array)
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			public override void Clear()
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			/// <summary>
			/// base.Clone builds a separate plain list. Its Data is then wrapped in a new read-only
			/// list, so the clone no longer follows the source.
			/// </summary>
			public override object Clone()
			{
				return new ReadOnlyV2DBoundingBoxCollList(((V2DBoundingBoxCollList)base.Clone())._data);
			}
			public override void Insert(int index, Brivelin.CyCore.V2D.V2DBoundingBox value)
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			public override void RemoveAt(int index)
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			public override void RemoveRange(int index, int count)
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			public override void Reverse()
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			public override void Reverse(int index, int count)
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			public override void Sort()
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			public override void Sort(System.Collections.IComparer comparer)
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			public override void Sort(int index, int count, System.Collections.IComparer comparer)
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			public override void TrimToSize()
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
		}
	}
}
