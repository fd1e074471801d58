/*
 * Provides a growable list of MultiSelectionModification items backed by an array that doubles as
 * it fills. It offers typed and non-generic IList access and an optional uniqueness mode. All
 * state lives in a nested Data object, so the read-only wrapper from ReadOnly shares storage with
 * its source and shows its later changes, and SyncRoot returns that shared object. Enumerators
 * detect changes of Count but not in-place replacement. When IsUnique is set, every add, insert
 * and indexed set first looks for an equal item, using the null-aware comparison in IndexOf.
 */
namespace Brivelin.CyCore.Tools.MultiSelection
{
	[System.Serializable]
	public class MultiSelectionModificationList :
		IMultiSelectionModificationList, IMultiSelectionModificationCollection,
		System.Collections.IList, System.Collections.ICollection,
		System.Collections.IEnumerable, System.ICloneable
	{
		[System.Serializable] [NineRays.Obfuscator.NotObfuscateAttribute]
		private sealed class Data
		{
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public const int DefaultCapacity = 16;
		
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public MultiSelectionModification[] Items;
		
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public int Count;
			
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public bool IsUnique;
			
			/// <summary>
			/// Validates a destination for Count items starting at index. An empty list copied to
			/// index 0 passes even into an empty array, which the index &gt;= array.Length check
			/// would otherwise reject. Example: Count 3, length 5, index 3 throws because 3 &gt; 5
			/// - 3.
			/// </summary>
			public void CheckCopyTo(System.Array array, int index)
			{
				if (array == null)
				throw new System.ArgumentNullException(A.UA.L(40765));
				if (array.Rank > 1)
				throw new System.ArgumentException(A.UA.L(127872), A.UA.L(40765));
				if (index == 0 && Count == 0)
				return;
				if (index < 0)
				throw new System.ArgumentOutOfRangeException(A.UA.L(127945), (object)index, A.UA.L(40641));
				if (index >= array.Length)
				throw new System.ArgumentException(A.UA.L(127966), A.UA.L(127945));
				if (Count > array.Length - index)
				throw new System.ArgumentException(A.UA.L(128047), A.UA.L(40765));
			}
			
			public void EnsureCapacity(int minimum)
			{
				// Doubles the array, or starts at DefaultCapacity from an empty one, but never
				// goes below minimum. Example: length 16 with minimum 17 gives 32, and length 0
				// with minimum 40 gives 40.
				int capacity = Items.Length == 0 ?
					DefaultCapacity : Items.Length * 2;
				if (capacity < minimum)
				capacity = minimum;
				SetCapacity(capacity);
			}
			public void SetCapacity(int capacity)
			{
				if (capacity == Items.Length)
				return;
				// A requested capacity of zero still allocates DefaultCapacity slots, so
				// TrimToSize on an empty list with a non-empty array leaves 16 slots.
				if (capacity == 0)
				Items = new MultiSelectionModification[DefaultCapacity];
				else
				{
					MultiSelectionModification[] items =
						new MultiSelectionModification[capacity];
					// Only the first Count items are carried over; every caller passes a capacity
					// of at least Count.
					System.Array.Copy(Items, items, Count);
					Items = items;
				}
			}
		
		}
	
		[System.Serializable]
		private sealed class Enumerator :
			IMultiSelectionModificationEnumerator, System.Collections.IEnumerator
		{
			private readonly Data _data;
			/// <summary>
			/// Count is captured at creation or Reset. MoveNext throws once the list's Count
			/// differs, so adding or removing during enumeration fails, while replacing an item
			/// through the indexer does not.
			/// </summary>
			private int _count;
			private int _index;
			
			internal Enumerator(Data data)
			{
				_data = data;
				_count = data.Count;
				_index = -1;
			}
			public MultiSelectionModification Current
			{
				get
				{
					if (_index < 0 || _index >= _data.Count)
				
					throw new System.InvalidOperationException(A.UA.L(128154));
					return _data.Items[_index];
				}
			}
			object System.Collections.IEnumerator.Current
			{
				get { return Current; }
			}
			public bool MoveNext()
			{
				if (_count != _data.Count)
				throw new System.InvalidOperationException(A.UA.L(128239));
				// The index starts at -1, so the first call moves to 0; the method returns false
				// once it passes the captured count.
				return ++_index < _count;
			}
			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			}
		}
	
		[NineRays.Obfuscator.NotObfuscateAttribute]
		private readonly Data _data;
		
		/// <summary>
		/// Wraps an existing Data without copying; the read-only subclass uses this to share
		/// storage.
		/// </summary>
		private
		MultiSelectionModificationList(Data data)
		: base()
		{
			_data = data;
		}
		public MultiSelectionModificationList()
		: base()
		{
			_data = new Data();
			_data.Items = new MultiSelectionModification[Data.DefaultCapacity];
		}
		
		public
		MultiSelectionModificationList(int capacity)
		: base()
		{
			if (capacity < 0)
			throw new System.ArgumentOutOfRangeException(
				A.UA.L(41131), (object)capacity, A.UA.L(40641));
				
			_data = new Data();
			// A capacity of 0 gives an empty array here; the first Add then grows it to
			// DefaultCapacity.
			_data.Items = new MultiSelectionModification[capacity];
		}
		public
		MultiSelectionModificationList(
			MultiSelectionModificationList collection)
		: base()
		{
			if (collection == null)
			throw new System.ArgumentNullException(A.UA.L(35415));
			
			_data = new Data();
			// The new list starts non-unique, so AddItems copies without duplicate checks and
			// IsUnique is not carried over.
			_data.Items = new MultiSelectionModification[collection.Count];
			
			AddItems(collection._data.Items, collection.Count);
		}
		public
		MultiSelectionModificationList(MultiSelectionModification[] array)
		: base()
		{
			if (array == null)
			throw new System.ArgumentNullException(A.UA.L(40765));
			
			_data = new Data();
			_data.Items = new MultiSelectionModification[array.Length];
			
			AddItems(array, array.Length);
		}
		public virtual int Capacity
		{
			get { return _data.Items.Length; }
			set
			{
				if (value < _data.Count)
				throw new System.ArgumentOutOfRangeException(
					A.UA.L(40559), (object)value, A.UA.L(40576));
				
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
			set
			{
				// Turning uniqueness on checks the current contents first; if duplicates exist, it
				// throws and the flag stays off. Turning it off needs no check.
				if (value == _data.IsUnique)
				return;
				
				if (value)
					CheckUnique();
					
				_data.IsUnique = value;
			}
		}
		public virtual MultiSelectionModification this[int index]
		{
			get
			{
				if (index < 0)
				throw new System.ArgumentOutOfRangeException(
					A.UA.L(9338), (object)index, A.UA.L(40641));
				
				if (index >= _data.Count)
				throw new System.ArgumentOutOfRangeException(
					A.UA.L(9338), (object)index, A.UA.L(40698));
					
				return _data.Items[index];
			}
			set
			{
				if (index < 0)
				throw new System.ArgumentOutOfRangeException(
					A.UA.L(9338), (object)index, A.UA.L(40641));
					
				if (index >= _data.Count)
				throw new System.ArgumentOutOfRangeException(
					A.UA.L(9338), (object)index, A.UA.L(40698));
					
				// The new value may equal the item it replaces at index, but no other item.
				if (_data.IsUnique)
				CheckNotContained(value, index);
				
				_data.Items[index] = value;
			}
		}
		
		object System.Collections.IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				this[index] =
					(MultiSelectionModification)value;
			}
		}
		
		public object SyncRoot
		{
			// Returns the shared Data, so a read-only wrapper and its source lock on the same
			// object.
			get { return _data; }
		}
		
		public virtual int Add(MultiSelectionModification value)
		{
			if (_data.IsUnique)
		
			CheckNotContained(value);
			int count = _data.Count;
			// Grows only when full; for example, 16 items in 16 slots grow to 32 before the 17th
			// is stored.
			if (count == _data.Items.Length)
				_data.EnsureCapacity(count + 1);
		
			_data.Items[count] = value;
			// The post-increment returns the index where the value was stored.
			return _data.Count++;
		}
		int System.Collections.IList.Add(object value)
		{
			return Add((MultiSelectionModification)value);
		}
		
		public virtual
		void AddRange(MultiSelectionModificationList collection)
		{
			if (collection == null)
			throw new System.ArgumentNullException(A.UA.L(35415));
			
			AddItems(collection._data.Items, collection.Count);
		}
		public virtual
		void AddRange(MultiSelectionModification[] array)
		{
			if (array == null)
			throw new System.ArgumentNullException(A.UA.L(40765));
			
			AddItems(array, array.Length);
		}
		
		public virtual void Clear()
		{
			if (_data.Count == 0)
			return;
			
			// Nulls the used slots so the array keeps no references to removed items; capacity is
			// unchanged.
			System.Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}
		
		public virtual object Clone()
		{
			// The clone gets exactly Count slots and its own Data, so later adds and removals on
			// either list don't affect the other, though both hold the same item references.
			MultiSelectionModificationList clone =
				new MultiSelectionModificationList(_data.Count);
			
			System.Array.Copy(_data.Items, 0,
				clone._data.Items, 0, _data.Count);
				
			clone._data.Count = _data.Count;
			clone._data.IsUnique = _data.IsUnique;
			
			return clone;
		}
		
		public bool Contains(MultiSelectionModification value)
		{
			return (IndexOf(value) >= 0);
		}
		
		bool System.Collections.IList.Contains(object value)
		{
			return Contains((MultiSelectionModification)value);
		}
		
		public
		void CopyTo(MultiSelectionModification[] array)
		{
			CopyTo(array, 0);
		}
		public
		void CopyTo(MultiSelectionModification[] array,
			int arrayIndex)
		{
			((System.Collections.ICollection)this).CopyTo(
				array, arrayIndex);
		}
		
		void System.Collections.ICollection.CopyTo(
			System.Array array, int index)
		{
			_data.CheckCopyTo(array, index);
			
			System.Array.Copy(_data.Items, 0, array, index, _data.Count);
		}
		
		public IMultiSelectionModificationEnumerator
		GetEnumerator()
		{
			return new Enumerator(_data);
		}
		System.Collections.IEnumerator
		System.Collections.IEnumerable.GetEnumerator()
		{
			return ((System.Collections.IEnumerator)(
				GetEnumerator()));
		}
		
		public int IndexOf(MultiSelectionModification value)
		{
			int count = _data.Count;
			MultiSelectionModification[] items = _data.Items;
			
			// Null is matched by reference; other values use value.Equals, so equality is whatever
			// MultiSelectionModification defines.
			if (value == null)
			{
				for (int i = 0; i < count; ++i)
				if (items[i] == null)
				return i;
				return (-1);
			}
			
			for (int i = 0; i < count; ++i)
			if (value.Equals(items[i]))
			return i;
			return (-1);
		}
		int System.Collections.IList.IndexOf(object value)
		{
			return IndexOf((
				MultiSelectionModification)value);
		}
		
		public
		virtual void Insert(int index,
			MultiSelectionModification value)
		{
			int count = _data.Count;
			
			if (index < 0)
			throw new System.ArgumentOutOfRangeException(
				A.UA.L(9338), (object)index, A.UA.L(40641));
			// An index equal to Count is allowed and appends the value.
			if (index > count)
			throw new System.ArgumentOutOfRangeException(
				A.UA.L(9338), (object)index, A.UA.L(40776));
			if (_data.IsUnique)
			CheckNotContained(value);
			
			if (count == _data.Items.Length)
				_data.EnsureCapacity(count + 1);
			
			// Shifts the tail right by one; for example, with Count 4 and index 1, items 1..3 move
			// to 2..4.
			if (index < count)
			System.Array.Copy(_data.Items, index,
				_data.Items, index + 1, count - index);
			
			_data.Items[index] = value;
			++_data.Count;
		}
		void System.Collections.IList.Insert(
			int index, object value)
		{
			Insert(index, (MultiSelectionModification)value);
		}
		
		public
		static MultiSelectionModificationList ReadOnly(
			MultiSelectionModificationList collection)
		{
			if (collection == null)
			throw new System.ArgumentNullException(A.UA.L(35415));
			
			// The wrapper shares the collection's Data, so later changes made through the source
			// are visible through it.
			return (new ReadOnlyMultiSelectionModificationList(
				collection._data));
		}
		
		public void Remove(MultiSelectionModification value)
		{
			int index = IndexOf(value);
			if (index >= 0)
			RemoveAt(index);
		}
		void System.Collections.IList.Remove(object value)
		{
			Remove((MultiSelectionModification)value);
		}
		
		public
		virtual void RemoveAt(int index)
		{
			if (index < 0)
			throw new System.ArgumentOutOfRangeException(
				A.UA.L(9338), (object)index, A.UA.L(40641));
			if (index >= _data.Count)
			throw new System.ArgumentOutOfRangeException(
				A.UA.L(9338), (object)index, A.UA.L(40698));
			
			Data data = _data;
				int count; MultiSelectionModification[] items;
			// Count drops first, so count is both the new size and the index of the slot freed at
			// the end. Example: with 5 items, removing index 1 copies items 2..4 to 1..3 and nulls
			// slot 4.
			count = --data.Count; items = _data.Items;
			if (index < count)
			System.Array.Copy(items, index + 1, items, index, count - index);
			items[count] = null;
		}
		
		public
		virtual void RemoveRange(int index, int count)
		{
			if (index < 0)
			throw new System.ArgumentOutOfRangeException(
				A.UA.L(9338), (object)index, A.UA.L(40641));
			if (count < 0)
			throw new System.ArgumentOutOfRangeException(
				A.UA.L(40835), (object)count, A.UA.L(40641));
			if (index + count > _data.Count)
			throw new System.ArgumentException(A.UA.L(40846));
			
			if (count == 0)
			return;
			
			// Example: with 6 items, index 1 and count 2, Count becomes 4, items 3..5 move to
			// 1..3, and slots 4..5 are cleared.
			_data.Count -= count;
			
			if (index < _data.Count)
			System.Array.Copy(_data.Items, index + count,
				_data.Items, index, _data.Count - index);
			System.Array.Clear(_data.Items, _data.Count, count);
		}
		
		public virtual void Reverse()
		{
			if (_data.Count > 1)
			System.Array.Reverse(
				_data.Items, 0, _data.Count);
		}
		public virtual void Reverse(int index, int count)
		{
			if (index < 0)
			throw new System.ArgumentOutOfRangeException(
				A.UA.L(9338), (object)index, A.UA.L(40641));
			if (count < 0)
			throw new System.ArgumentOutOfRangeException(
				A.UA.L(40835), (object)count, A.UA.L(40641));
			if (index + count > _data.Count)
			throw new System.ArgumentException(A.UA.L(40846));
				
			if (count > 1 && _data.Count > 1)
			System.Array.Reverse(
				_data.Items, index, count);
		}
		
		public virtual void Sort()
		{
			if (_data.Count > 1)
			System.Array.Sort(
				_data.Items, 0, _data.Count);
		}
		public virtual void Sort(
			System.Collections.IComparer comparer)
		{
			if (_data.Count > 1)
			System.Array.Sort(
				_data.Items, 0, _data.Count,
				comparer);
		}
		public virtual void Sort(int index, int count,
			System.Collections.IComparer comparer)
		{
			if (index < 0)
			throw new System.ArgumentOutOfRangeException(
				A.UA.L(9338), (object)index, A.UA.L(40641));
			if (count < 0)
			throw new System.ArgumentOutOfRangeException(
				A.UA.L(40835), (object)count, A.UA.L(40641));
			if (index + count > _data.Count)
			throw new System.ArgumentException(A.UA.L(40846));
			
			if (count > 1 && _data.Count > 1)
			System.Array.Sort(
				_data.Items, index, count, comparer);
		}
		
		public
		MultiSelectionModification[] ToArray()
		{
			MultiSelectionModification[] result =
				new MultiSelectionModification[_data.Count];
			
			System.Array.Copy(_data.Items, result, _data.Count);
			
			return result;
		}
		
		public virtual void TrimToSize()
		{
			// Sets the capacity to Count; see SetCapacity for the zero case.
			_data.SetCapacity(_data.Count);
		}
		
		private void AddItems(
			MultiSelectionModification[] items, int count)
		{
			if (count == 0)
			return;
			
			// Checks the first count items against current contents and against each other.
			if (_data.IsUnique)
			for (int i = 0; i < count; ++i)
			{
			CheckNotContained(items[i]);
			for (int j = 0; j < i; ++j)
			if (items[i] == null ? items[j] == null : items[i].Equals(items[j]))
			throw new System.NotSupportedException(A.UA.L(41024));
			}
			// All uniqueness checks finish before anything is copied, so a duplicate leaves the
			// list unchanged.
			if (_data.Count + count > _data.Items.Length)
			_data.EnsureCapacity(_data.Count + count);
			
			System.Array.Copy(items, 0, _data.Items, _data.Count, count);
			
			_data.Count += count;
		}
		private void CheckUnique()
		{
			MultiSelectionModification[] items = _data.Items;
			// Walks from the end. IndexOf returns the first match, so a result below i means an
			// equal item appears earlier. Example: for items A, B, A, at i 2 IndexOf(A) is 0, so
			// it throws.
			for (int i = _data.Count - 1; i > 0; --i)
			if (IndexOf(items[i]) < i)
			throw new System.InvalidOperationException(
				A.UA.L(40933));
		}
		
		private void CheckNotContained(MultiSelectionModification value)
		{
			if (IndexOf(value) >= 0)
			throw new System.NotSupportedException(A.UA.L(41024));
		}
		private void CheckNotContained(MultiSelectionModification value, int index)
		{
			// IndexOf finds the first equal item; a match at index itself is allowed because that
			// slot is being replaced.
			int existing = IndexOf(value);
			if (existing >= 0)
			if (existing != index)
			throw new System.NotSupportedException(A.UA.L(41024));
		}
		
		/// <summary>
		/// Shares the source's Data. Every mutating member throws NotSupportedException, while
		/// reads, copying and enumeration pass through to the shared storage.
		/// </summary>
		private sealed class ReadOnlyMultiSelectionModificationList :
			MultiSelectionModificationList
		{
			public ReadOnlyMultiSelectionModificationList(Data data)
			: base(data)
			{
			}
			
			public override int Capacity
			{
				get { return base.Capacity; }
				set
				{
					throw new System.NotSupportedException(A.UA.L(128346));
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
				get { return base.IsUnique; }
				set
				{
					throw new System.NotSupportedException(A.UA.L(128346));
				}
			}
			public override MultiSelectionModification this[int index]
			{
				get { return base[index]; }
				set
				{
					throw new System.NotSupportedException(A.UA.L(128346));
				}
			}
			
			public override int Add(MultiSelectionModification value)
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			public override void AddRange(
				MultiSelectionModificationList collection)
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			public override void AddRange(
				MultiSelectionModification[] array)
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			
			public override void Clear()
			{
				throw new System.NotSupportedException(A.UA.L(128346));
			}
			
			public override object Clone()
			{
				// base.Clone builds an independent writable copy whose Data is then wrapped, so
				// the clone is a read-only snapshot that does not follow the source.
				return ((new ReadOnlyMultiSelectionModificationList(
					((MultiSelectionModificationList)(base.Clone()))._data)));
			}
			
			public override void Insert(int index,
				MultiSelectionModification value)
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
