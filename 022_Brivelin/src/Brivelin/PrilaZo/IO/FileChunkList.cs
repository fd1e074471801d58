/*
 * Keeps FileChunk references in a growable array with a separate element count, as a typed
 * non-generic list. Every list object holds one shared Data record (items, count, uniqueness
 * flag). A read-only view made by ReadOnly points at that same record, so changes through the
 * source list show through the view. Enumerators also read the shared record and fail on their
 * next MoveNext if the count has changed. When IsUnique is on, each insertion path checks by
 * reference that the element is not already present.
 */
using System;
using System.Collections;

namespace Brivelin.PrilaZo.IO
{
	[Serializable]
	public class FileChunkList : IFileChunkList, IFileChunkCollection, IList, ICollection, IEnumerable, ICloneable
	{
		/// <summary>
		/// Holds the state shared between a list, its read-only views and its enumerators. Only the
		/// first Count slots of Items are in use. Slots past Count are kept null by Clear, RemoveAt
		/// and RemoveRange.
		/// </summary>
		[Serializable]
		[NineRays.Obfuscator.NotObfuscate]
		private sealed class Data
		{
			public const int DefaultCapacity = 16;

			[NineRays.Obfuscator.NotObfuscate]
			public FileChunk[] Items;

			[NineRays.Obfuscator.NotObfuscate]
			public int Count;

			[NineRays.Obfuscator.NotObfuscate]
			public bool IsUnique;

			/// <summary>
			/// Checks run in a fixed order. An index of zero with an empty list returns before the
			/// bounds checks, so copying nothing into a zero-length array is accepted.
			/// </summary>
			public void ValidateCopyToArgs(Array array, int arrayIndex)
			{
				if (array == null)
				{
					throw new BaseArgumentNullException(Brivelin.CyLang.PhrasebookCore.Get(17164));
				}
				if (array.Rank > 1)
				{
					throw new ArgumentException(Brivelin.CyLang.PhrasebookCore.Get(22077), Brivelin.CyLang.PhrasebookCore.Get(17164));
				}
				if (arrayIndex == 0 && Count == 0)
				{
					return;
				}
				if (arrayIndex < 0)
				{
					throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(22150), (object)arrayIndex, Brivelin.CyLang.PhrasebookCore.Get(17019));
				}
				if (arrayIndex >= array.Length)
				{
					throw new ArgumentException(Brivelin.CyLang.PhrasebookCore.Get(22171), Brivelin.CyLang.PhrasebookCore.Get(22150));
				}
				// The free room after arrayIndex must hold every element. With Length 10 and index
				// 7, only 3 slots remain, so a count of 4 throws.
				if (Count > array.Length - arrayIndex)
				{
					throw new ArgumentException(Brivelin.CyLang.PhrasebookCore.Get(22252), Brivelin.CyLang.PhrasebookCore.Get(17164));
				}
			}

			/// <summary>
			/// Doubles the array, or starts at 16 when it is empty, unless the caller needs more.
			/// Length 16 needing 17 gives 32. Length 10 with Count 10 adding 30 needs 40, which
			/// beats 20, so 40 is used.
			/// </summary>
			public void InternalEnsureCapacity(int minimumCapacity)
			{
				int num = ((Items.Length == 0) ? 16 : (Items.Length * 2));
				if (num < minimumCapacity)
				{
					num = minimumCapacity;
				}
				InternalSetCapacity(num);
			}

			/// <summary>
			/// Reallocates only when the size differs and copies the first Count items. A requested
			/// size of zero gives a fresh 16-slot array, not an empty one. Callers must not pass a
			/// value below Count, or Array.Copy overruns the new array.
			/// </summary>
			public void InternalSetCapacity(int value)
			{
				if (value != Items.Length)
				{
					if (value == 0)
					{
						Items = new FileChunk[16];
						return;
					}
					FileChunk[] array = new FileChunk[value];
                    Array.Copy(Items, 0, array, 0, Count);
					Items = array;
				}
			}
		}

		/// <summary>
		/// Walks the shared Data record from index -1. Only a change in the count is detected: a
		/// replacement through the indexer during enumeration does not throw.
		/// </summary>
		[Serializable]
		private sealed class Enumerator : IFileChunkEnumerator, IEnumerator
		{
			private readonly Data _data;

			private int _count;

			private int _index;

			public FileChunk Current
			{
				get
				{
					// Covers a read before the first MoveNext, after the end, and after the list
					// shrank below the current position.
					if (_index < 0 || _index >= _data.Count)
					{
						throw new InvalidOperationException(Brivelin.CyLang.PhrasebookCore.Get(22359));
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

			internal Enumerator(Data data)
			{
				_data = data;
				_count = data.Count;
				_index = -1;
			}

			public bool MoveNext()
			{
				// Compares the count captured at creation or Reset with the live count, so an Add
				// or Remove between steps throws here.
				if (_count != _data.Count)
				{
                    throw new InvalidOperationException(Brivelin.CyLang.PhrasebookCore.Get(22444));
				}
				return ++_index < _count;
			}

			public void Reset()
			{
				// Captures the current count again, so an enumerator reset after a change becomes
				// usable again.
				_count = _data.Count;
				_index = -1;
			}
		}

		/// <summary>
		/// Wraps an existing Data record without copying it. Every mutating override throws
		/// NotSupportedException, while reads go to the base list and so reflect later changes made
		/// through the original list.
		/// </summary>
		private sealed class ReadOnlyFileChunkList : FileChunkList
		{
			public override int Capacity
			{
				get
				{
					return base.Capacity;
				}
				set
				{
                    throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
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
                    throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
				}
			}

			public override FileChunk this[int index]
			{
				get
				{
					return base[index];
				}
				set
				{
                    throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
				}
			}

			public ReadOnlyFileChunkList(Data data)
				: base(data)
			{
			}

			public override int Add(FileChunk value)
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
			}

			public override void AddRange(FileChunkList collection)
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
			}

			public override void AddRange(FileChunk[] array)
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
			}

			public override void Clear()
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
			}

			public override object Clone()
			{
				// Clones the base list first, so the new view wraps its own independent copy
				// rather than the shared record.
				return new ReadOnlyFileChunkList(((FileChunkList)base.Clone())._data);
			}

			public override void Insert(int index, FileChunk value)
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
			}

			public override void RemoveAt(int index)
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
			}

			public override void RemoveRange(int index, int count)
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
			}

			public override void Reverse()
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
			}

			public override void Reverse(int index, int count)
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
			}

			public override void Sort()
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
			}

			public override void Sort(IComparer comparer)
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
			}

			public override void Sort(int index, int count, IComparer comparer)
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
			}

			public override void TrimToSize()
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(22551));
			}
		}

		/// <summary>
		/// The only instance field, shared by reference with read-only views and enumerators
		/// created from this list.
		/// </summary>
		[NineRays.Obfuscator.NotObfuscate]
		private readonly Data _data;

		public virtual int Capacity
		{
			get
			{
				return _data.Items.Length;
			}
			set
			{
				// Shrinking below the number of stored elements would drop items, so it is
				// rejected before any reallocation.
				if (value < _data.Count)
				{
                    throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(16926), (object)value, Brivelin.CyLang.PhrasebookCore.Get(16943));
				}
				_data.InternalSetCapacity(value);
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
            // Turning the flag on first scans the current contents, so the flag is only set if no
            // reference appears twice. Turning it off needs no check.
            set
            {
                if (value != _data.IsUnique)
                {
                    if (value)
                    {
                        this.ValidateIntegrity();
                    }
                    _data.IsUnique = value;
                }
            }
		}

		public virtual FileChunk this[int index]
		{
			get
			{
				if (index < 0)
				{
                    throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17008), (object)index, Brivelin.CyLang.PhrasebookCore.Get(17019));
				}
				if (index >= _data.Count)
				{
                    throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17008), (object)index, Brivelin.CyLang.PhrasebookCore.Get(17076));
				}
				return _data.Items[index];
			}
			// Indices from 0 to Count-1 are accepted. Slots between Count and Capacity exist in
			// the array but are out of range here.
			set
			{
				if (index < 0)
				{
                    throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17008), (object)index, Brivelin.CyLang.PhrasebookCore.Get(17019));
				}
				if (index >= _data.Count)
				{
                    throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17008), (object)index, Brivelin.CyLang.PhrasebookCore.Get(17076));
				}
				// Passes the target index so that storing a reference back into its own slot is
				// allowed. The same reference at any other position throws.
				if (_data.IsUnique)
				{
					ValidateValueUnique(value, index);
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
				this[index] = (FileChunk)value;
			}
		}

		/// <summary>
		/// Returns the shared record, so a list and its read-only views lock on the same object.
		/// </summary>
		public object SyncRoot
		{
			get
			{
				return _data;
			}
		}

		private FileChunkList(Data data)
		{
			_data = data;
		}

		/// <summary>
		/// Starts with 16 slots, which matches the growth rule in InternalEnsureCapacity.
		/// </summary>
		public FileChunkList()
		{
			_data = new Data();
			_data.Items = new FileChunk[16];
		}

		/// <summary>
		/// A capacity of zero is allowed and gives an empty array. The first Add then grows it to
		/// 16.
		/// </summary>
		public FileChunkList(int capacity)
		{
			if (capacity < 0)
			{
                throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17530), (object)capacity, Brivelin.CyLang.PhrasebookCore.Get(17019));
			}
			_data = new Data();
			_data.Items = new FileChunk[capacity];
		}

		/// <summary>
		/// Copies only the first Count references from the source. The uniqueness flag is not
		/// carried over, so the new list accepts duplicates.
		/// </summary>
		public FileChunkList(FileChunkList collection)
		{
			if (collection == null)
			{
                throw new BaseArgumentNullException(Brivelin.CyLang.PhrasebookCore.Get(17143));
			}
			_data = new Data();
			_data.Items = new FileChunk[collection.Count];
			AddRange(collection._data.Items, collection.Count);
		}

		public FileChunkList(FileChunk[] array)
		{
			if (array == null)
			{
                throw new BaseArgumentNullException(Brivelin.CyLang.PhrasebookCore.Get(17164));
			}
			_data = new Data();
			_data.Items = new FileChunk[array.Length];
			AddRange(array, array.Length);
		}

		/// <summary>
		/// Returns the slot the element was written to. The count is incremented after it is read,
		/// so a list of 3 stores at index 3, returns 3 and then holds 4.
		/// </summary>
		public virtual int Add(FileChunk value)
		{
			if (_data.IsUnique)
			{
				ValidateValueUnique(value);
			}
			int count = _data.Count;
			if (count == _data.Items.Length)
			{
				_data.InternalEnsureCapacity(count + 1);
			}
			_data.Items[count] = value;
			return _data.Count++;
		}

		int IList.Add(object value)
		{
			return Add((FileChunk)value);
		}

		public virtual void AddRange(FileChunkList collection)
		{
			if (collection == null)
			{
                throw new BaseArgumentNullException(Brivelin.CyLang.PhrasebookCore.Get(17143));
			}
			AddRange(collection._data.Items, collection.Count);
		}

		public virtual void AddRange(FileChunk[] array)
		{
			if (array == null)
			{
                throw new BaseArgumentNullException(Brivelin.CyLang.PhrasebookCore.Get(17164));
			}
			AddRange(array, array.Length);
		}

		/// <summary>
		/// Searches only the used part of the array. The result is meaningful only if that part is
		/// ordered by the same comparer. Array.BinarySearch returns the bitwise complement of the
		/// insertion point when nothing matches.
		/// </summary>
		public int BinarySearch(FileChunk value, IComparer comparer)
		{
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}

		public int BinarySearch(int index, int count, FileChunk value, IComparer comparer)
		{
			if (index < 0)
			{
                throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17008), (object)index, Brivelin.CyLang.PhrasebookCore.Get(17019));
			}
			if (count < 0)
			{
                throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17175), (object)count, Brivelin.CyLang.PhrasebookCore.Get(17019));
			}
			// The range must end within the used elements. Index 3 with count 4 needs Count of at
			// least 7.
			if (index + count > _data.Count)
			{
                throw new ArgumentException(Brivelin.CyLang.PhrasebookCore.Get(17186));
			}
			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		public virtual void Clear()
		{
			// Nulls out the used slots before resetting the count, so removed chunks are no longer
			// referenced by the array. Capacity is unchanged.
			if (_data.Count != 0)
			{
				Array.Clear(_data.Items, 0, _data.Count);
				_data.Count = 0;
			}
		}

		/// <summary>
		/// Makes a shallow copy with exactly Count slots and keeps the uniqueness flag. Both lists
		/// then refer to the same chunk objects.
		/// </summary>
		public virtual object Clone()
		{
			FileChunkList list = new FileChunkList(_data.Count);
			Array.Copy(_data.Items, 0, list._data.Items, 0, _data.Count);
			list._data.Count = _data.Count;
			list._data.IsUnique = _data.IsUnique;
			return list;
		}

		public bool Contains(FileChunk value)
		{
			return IndexOf(value) >= 0;
		}

		/// <summary>
		/// Unlike Clone, this clones each non-null chunk, so the lists share no elements. Null
		/// entries stay null. The new list starts with IsUnique off.
		/// </summary>
		public FileChunkList Copy()
		{
			int count = _data.Count;
			FileChunkList list = new FileChunkList(count);
			FileChunk[] items = _data.Items;
			FileChunk[] items2 = list._data.Items;
			for (int i = 0; i < count; i++)
			{
				if (items[i] != null)
				{
					items2[i] = (FileChunk)items[i].Clone();
				}
			}
			list._data.Count = count;
			return list;
		}

		bool IList.Contains(object value)
		{
			return Contains((FileChunk)value);
		}

		public void CopyTo(FileChunk[] array)
		{
			((ICollection)this).CopyTo(array, 0);
		}

		public void CopyTo(FileChunk[] array, int arrayIndex)
		{
			((ICollection)this).CopyTo(array, arrayIndex);
		}

		/// <summary>
		/// All CopyTo overloads end here. The arguments are checked before any element is written,
		/// so a rejected call leaves the target untouched.
		/// </summary>
		void ICollection.CopyTo(Array array, int arrayIndex)
		{
			_data.ValidateCopyToArgs(array, arrayIndex);
			Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}

		public IFileChunkEnumerator GetEnumerator()
		{
			return new Enumerator(_data);
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return (IEnumerator)GetEnumerator();
		}

		/// <summary>
		/// Matches by reference, not Equals, so two distinct chunks with equal content count as
		/// different. Contains, Remove and the uniqueness checks all rely on this. A null value
		/// finds the first null slot.
		/// </summary>
		public int IndexOf(FileChunk value)
		{
			int count = _data.Count;
			FileChunk[] items = _data.Items;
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
				if ((object)value == (object)items[i])
				{
					return i;
				}
			}
			return -1;
		}

		int IList.IndexOf(object value)
		{
			return IndexOf((FileChunk)value);
		}

		/// <summary>
		/// An index equal to Count is allowed and appends. Insert at 1 into a list of 3 first moves
		/// the 2 items at indices 1 and 2 up one slot.
		/// </summary>
		public virtual void Insert(int index, FileChunk value)
		{
			int count = _data.Count;
			if (index < 0)
			{
                throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17008), (object)index, Brivelin.CyLang.PhrasebookCore.Get(17019));
			}
			if (index > count)
			{
                throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17008), (object)index, Brivelin.CyLang.PhrasebookCore.Get(17273));
			}
			if (_data.IsUnique)
			{
				ValidateValueUnique(value);
			}
			if (count == _data.Items.Length)
			{
				_data.InternalEnsureCapacity(count + 1);
			}
			if (index < count)
			{
				Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
			}
			_data.Items[index] = value;
			_data.Count++;
		}

		void IList.Insert(int index, object value)
		{
			Insert(index, (FileChunk)value);
		}

		/// <summary>
		/// Returns a view over the same storage, not a snapshot. Later changes made through the
		/// argument are visible through the result.
		/// </summary>
		public static FileChunkList ReadOnly(FileChunkList collection)
		{
			if (collection == null)
			{
                throw new BaseArgumentNullException(Brivelin.CyLang.PhrasebookCore.Get(17143));
			}
			return new ReadOnlyFileChunkList(collection._data);
		}

		/// <summary>
		/// Removes only the first matching reference and does nothing when the value is absent.
		/// </summary>
		public void Remove(FileChunk value)
		{
			int num = IndexOf(value);
			if (num >= 0)
			{
				RemoveAt(num);
			}
		}

		void IList.Remove(object value)
		{
			Remove((FileChunk)value);
		}

		public virtual void RemoveAt(int index)
		{
			if (index < 0)
			{
                throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17008), (object)index, Brivelin.CyLang.PhrasebookCore.Get(17019));
			}
			if (index >= _data.Count)
			{
                throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17008), (object)index, Brivelin.CyLang.PhrasebookCore.Get(17076));
			}
			// Decrements the shared count first, so num is the new count. With Count 5 and index
			// 1, the count becomes 4, items 2 to 4 move to 1 to 3, and the vacated slot 4 is
			// cleared.
			Data data = _data;
			int num = data.Count - 1;
			int count = (data.Count = num);
			num = count;
			FileChunk[] items = _data.Items;
			if (index < num)
			{
				Array.Copy(items, index + 1, items, index, num - index);
			}
			items[num] = null;
		}

		public virtual void RemoveRange(int index, int count)
		{
			if (index < 0)
			{
                throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17008), (object)index, Brivelin.CyLang.PhrasebookCore.Get(17019));
			}
			if (count < 0)
			{
                throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17175), (object)count, Brivelin.CyLang.PhrasebookCore.Get(17019));
			}
			if (index + count > _data.Count)
			{
                throw new ArgumentException(Brivelin.CyLang.PhrasebookCore.Get(17186));
			}
			// With Count 10, index 3 and count 4, the count becomes 6, items 7 to 9 move to 3 to
			// 5, and slots 6 to 9 are cleared.
			if (count != 0)
			{
				_data.Count -= count;
				if (index < _data.Count)
				{
					Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
				}
				Array.Clear(_data.Items, _data.Count, count);
			}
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
                throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17008), (object)index, Brivelin.CyLang.PhrasebookCore.Get(17019));
			}
			if (count < 0)
			{
                throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17175), (object)count, Brivelin.CyLang.PhrasebookCore.Get(17019));
			}
			if (index + count > _data.Count)
			{
                throw new ArgumentException(Brivelin.CyLang.PhrasebookCore.Get(17186));
			}
            if (count > 1 && _data.Count > 1)
            {
                Array.Reverse(_data.Items, index, count);
            }
		}

		/// <summary>
		/// Without a comparer, Array.Sort uses each chunk's IComparable implementation and throws
		/// InvalidOperationException if the elements cannot be compared.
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
                throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17008), (object)index, Brivelin.CyLang.PhrasebookCore.Get(17019));
			}
			if (count < 0)
			{
                throw new BaseArgumentOutOfRangeException(Brivelin.CyLang.PhrasebookCore.Get(17175), (object)count, Brivelin.CyLang.PhrasebookCore.Get(17019));
			}
			if (index + count > _data.Count)
			{
                throw new ArgumentException(Brivelin.CyLang.PhrasebookCore.Get(17186));
			}
			if (count > 1 && _data.Count > 1)
			{
				Array.Sort(_data.Items, index, count, comparer);
			}
		}

		/// <summary>
		/// Returns a new array sized exactly to Count. It holds the same chunk references, so
		/// changes to the array do not affect the list.
		/// </summary>
		public FileChunk[] ToArray()
		{
			FileChunk[] array = new FileChunk[_data.Count];
			Array.Copy(_data.Items, array, _data.Count);
			return array;
		}

		/// <summary>
		/// Shrinks the array to Count. An empty list ends up with 16 slots, because of the
		/// zero-capacity rule in InternalSetCapacity.
		/// </summary>
		public virtual void TrimToSize()
		{
			_data.InternalSetCapacity(_data.Count);
		}

		/// <summary>
		/// Shared by the constructors and public AddRange. Each incoming element is checked against
		/// the existing contents, not against the others in the same batch, before anything is
		/// copied. A rejected batch therefore leaves the list unchanged.
		/// </summary>
		private void AddRange(FileChunk[] array, int count)
		{
			if (count != 0)
			{
				if (_data.IsUnique)
				{
					FileChunk[] array2 = array;
					for (int i = 0; i < count; i++)
					{
						ValidateValueUnique(array2[i]);
					}
				}
				// Grows at most once per batch, to at least Count plus count, rather than once per
				// element.
				if (_data.Count + count > _data.Items.Length)
				{
					_data.InternalEnsureCapacity(_data.Count + count);
				}
				Array.Copy(array, 0, _data.Items, _data.Count, count);
				_data.Count += count;
			}
		}

		/// <summary>
		/// Walks backwards from the last element. If a reference is found earlier than its own
		/// position, it occurs twice. Index 0 is skipped because nothing precedes it.
		/// </summary>
		private void ValidateIntegrity()
		{
			FileChunk[] items = _data.Items;
			for (int num = _data.Count - 1; num > 0; num--)
			{
				if (IndexOf(items[num]) < num)
				{
                    throw new InvalidOperationException(Brivelin.CyLang.PhrasebookCore.Get(17332));
				}
			}
		}

		/// <summary>
		/// Used for new elements, so any existing occurrence of the reference is a duplicate.
		/// </summary>
		private void ValidateValueUnique(FileChunk value)
		{
			if (IndexOf(value) >= 0)
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(17423));
			}
		}

		private void ValidateValueUnique(FileChunk value, int index)
		{
			int num = IndexOf(value);
			if (num >= 0 && num != index)
			{
                throw new NotSupportedException(Brivelin.CyLang.PhrasebookCore.Get(17423));
			}
		}
	}
}
