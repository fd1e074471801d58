/*
 * Keeps ViewMan items in an array that grows on demand, plus a count of the slots in use, both
 * held in a private Data object. The writable list, its enumerators and any read-only wrapper all
 * point at the same Data instance, so they see each other's changes. Every add, insert and range
 * add grows the array through Data.SetMinimumCapacity, which at least doubles it. When IsUnique is
 * on, each add, insert, range add and indexer write first checks for an equal item and throws if
 * one is found. Items can also be found by their ViewManGuid, in a linear scan.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Runtime .Serialization ;
using System.Runtime .CompilerServices ;
using NineRays.Obfuscator ;

namespace Brivelin.CyCore .Collections
{
	/// <summary>
	/// A strongly-typed collection.
	/// </summary>
	[Serializable ]
	public class ViewManCollList : IViewManCollList, IViewManCollection, IList, ICollection, IEnumerable, ICloneable
	{
		/// <summary>
		/// Holds the storage; it is readonly, so a read-only wrapper built on the same Data always
		/// reflects later changes to this list.
		/// </summary>
		[ NotObfuscateAttribute ]
		private readonly Data _data;
		/// <summary>
		/// Wraps existing storage without copying it; only ReadOnlyList uses this, to share the
		/// source list's Data.
		/// </summary>
		private ViewManCollList( Data data )
		{
			_data = data;
		}
		public ViewManCollList()
		{
			_data = new Data();
			// Starts with 16 slots; IsUnique starts false from the Data default.
			_data.Items = new ViewMan[16];
		}

		public ViewManCollList( int capacity )
		{
			if ( capacity < 0 )
			{
				throw new ArgumentOutOfRangeException( "%A_0", capacity, "%A1" );
			}
			_data = new Data();
			// A capacity of 0 gives an empty array; the first Add then grows it to 16 through
			// SetMinimumCapacity.
			_data.Items = new ViewMan[capacity];
		}

		public ViewManCollList( ViewManCollList collection )
		{
			if ( collection == null )
			{
				throw new ArgumentNullException( "%A%A" );
			}
			_data = new Data();
			// The array is sized exactly to the source's Count; IsUnique is not copied, so the
			// range add below runs no duplicate checks.
			_data.Items = new ViewMan[collection.Count];
			AddRange( collection._data.Items, collection.Count );
		}

		public ViewManCollList( ViewMan[] array )
		{
			if ( array == null )
			{
				throw new ArgumentNullException( "%A%A" );
			}
			_data = new Data();
			_data.Items = new ViewMan[array.Length];
			AddRange( array, array.Length );
		}

		public virtual int Capacity
		{
			get
			{
				return _data.Items.Length;
			}
			set
			{
				// Lowering capacity below Count would drop items, so it is refused; on an empty
				// list a value of 0 still ends up as 16 slots in SetCapacity.
				if ( value < _data.Count )
				{
					throw new ArgumentOutOfRangeException( "%A%A", value, "%A%A_0" );
				}
				_data.SetCapacity( value );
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
				// Turning uniqueness on scans the current items first; if a duplicate exists,
				// EnsureUnique throws and the flag stays false. Turning it off needs no check.
				if ( value == _data.IsUnique )
				{
					return;
				}
				if ( value )
				{
					EnsureUnique();
				}
				_data.IsUnique = value;
			}
		}

		public ViewMan this[ Guid key ]
		{
			get
			{
				// Returns null rather than throwing when no item has this key.
				return GetByKey( key );
			}
		}

		public virtual ViewMan this[ int index ]
		{
			get
			{
				// Bounds are checked against Count, not the array length, so spare slots past
				// Count can never be read or written.
				if ( index < 0 )
				{
					throw new ArgumentOutOfRangeException( "%A_1", index, "%A_0" );
				}
				if ( index >= _data.Count )
				{
					throw new ArgumentOutOfRangeException( "%A_1", index, "%A1_1" );
				}
				return _data.Items[ index];
			}
			set
			{
				if ( index < 0 )
				{
					throw new ArgumentOutOfRangeException( "%A_1", index, "%A_0" );
				}
				if ( index >= _data.Count )
				{
					throw new ArgumentOutOfRangeException( "%A_1", index, "%A1_1" );
				}
				// Uses the index-aware check, so writing back an item equal to the one already in
				// that slot is allowed.
				if ( _data.IsUnique )
				{
					EnsureUnique( value, index );
				}
				_data.Items[ index] = value;
			}
		}

		object IList.this[ int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				// A value of another type throws InvalidCastException; null passes the cast.
				this[ index] = ( ViewMan )value;
			}
		}

		public object SyncRoot
		{
			get
			{
				// Returns the shared Data, so locking on a list and on its read-only wrapper locks
				// the same object.
				return _data;
			}
		}

		public virtual int Add( ViewMan value )
		{
			if ( _data.IsUnique )
			{
				EnsureUnique( value );
			}
			int oldSize = _data.Count;
			// Grows only when full; for example, Count 16 in a 16-slot array asks for 17 and gets
			// 32.
			if ( oldSize == _data.Items.Length )
			{
				_data.SetMinimumCapacity( oldSize + 1 );
			}
			_data.Items[oldSize] = value;
			// Returns the index just filled, then increments Count.
			return _data.Count++;
		}

		int IList.Add( object value )
		{
			return Add( ( ViewMan )value );
		}

		public virtual void AddRange( ViewManCollList collection )
		{
			if ( collection == null )
			{
				throw new ArgumentNullException( "%A%A" );
			}
			// The source array is read before any growth, so adding a list to itself copies from
			// the old buffer and doubles the contents, unless IsUnique rejects the duplicates.
			AddRange( collection._data.Items, collection.Count );
		}

		public virtual void AddRange( ViewMan[] array )
		{
			if ( array == null )
			{
				throw new ArgumentNullException( "%A%A" );
			}
			AddRange( array, array.Length );
		}

		public int BinarySearch( ViewMan value, IComparer comparer )
		{
			// Array.BinarySearch needs the first Count items sorted by the same comparer; a miss
			// returns the bitwise complement of the insertion point.
			return Array.BinarySearch( _data.Items, 0, _data.Count, value, comparer );
		}

		public int BinarySearch( int index, int count, ViewMan value, IComparer comparer )
		{
			if ( index < 0 )
			{
				throw new ArgumentOutOfRangeException( "%A_1", index, "%A_0" );
			}
			if ( count < 0 )
			{
				throw new ArgumentOutOfRangeException( "%A%A", count, "%A_0" );
			}
			// The range must lie inside the used slots, so searching never reaches the spare nulls
			// past Count.
			if ( index + count > _data.Count )
			{
				throw new ArgumentException( "%A_ %A_%A" );
			}
			return Array.BinarySearch( _data.Items, index, count, value, comparer );
		}

		public virtual void Clear()
		{
			if ( _data.Count == 0 )
			{
				return;
			}
			// Nulls only the used slots so the list stops holding those references; the capacity
			// is kept.
			Array.Clear( _data.Items, 0, _data.Count );
			_data.Count = 0;
		}

		public virtual object Clone()
		{
			ViewManCollList clone = new ViewManCollList( _data.Count );
			// Copies references only, so both lists share the same ViewMan objects; unlike Copy,
			// IsUnique is carried over.
			Array.Copy( _data.Items, 0, clone._data.Items, 0, _data.Count );
			clone._data.Count = _data.Count;
			clone._data.IsUnique = _data.IsUnique;
			return clone;
		}

		public bool Contains( ViewMan value )
		{
			return IndexOf( value ) >= 0;
		}

		bool IList.Contains( object value )
		{
			return Contains( ( ViewMan )value );
		}

		public bool ContainsKey( Guid key )
		{
			return IndexOfKey( key ) >= 0;
		}

		/// <summary>
		/// 列表的可編輯複製，新舊列表不會指向同一位址
		/// </summary>
		/// <returns></returns>
		public ViewManCollList Copy( )
		{
			int iCount = _data.Count;
			ViewManCollList r = new ViewManCollList( iCount );
			ViewMan[] l = _data.Items;
			ViewMan[] rt = r ._data.Items;
			for ( int i = 0; i < iCount; ++i )
			{
				// Null slots stay null in the new list; every other item goes through
				// ViewMan.Clone, and the new list starts with IsUnique false.
				if ( l[i] != null )
					rt[i] = ( ViewMan )l[i].Clone( );
			}
			r ._data.Count = iCount;
			return r;
		}

		public void CopyTo( ViewMan[] array )
		{
			( ( ICollection )this).CopyTo( ( Array )array, 0 );
		}

		public void CopyTo( ViewMan[] array, int arrayIndex )
		{
			( ( ICollection )this).CopyTo( ( Array )array, arrayIndex );
		}

		void ICollection.CopyTo( Array array, int arrayIndex )
		{
			// Validation runs before copying so a bad target throws before anything is written.
			_data.EnsureValidCopy( array, arrayIndex );
			Array.Copy( _data.Items, 0, array, arrayIndex, _data.Count );
		}

		public ViewMan GetByKey( System.Guid key )
		{
			int index = IndexOfKey( key );
			if ( index >= 0 )
			{
				return _data.Items[ index];
			}
			return null;
		}

		public IViewManEnumerator GetEnumerator()
		{
			// The enumerator shares Data, so it reads the live array but remembers the Count at
			// creation.
			return ( IViewManEnumerator )new Enumerator( _data );
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return ( IEnumerator )GetEnumerator();
		}

		public int IndexOf( ViewMan value )
		{
			int iCount = _data.Count;
			ViewMan[] l = _data.Items;
			// Nulls are matched separately because value.Equals cannot be called on null; the
			// first match wins, so duplicates report their lowest index.
			if ( value == null )
			{
				for ( int i = 0; i < iCount; ++i )
				{
					if ( l[i] == null )
					{
						return i ;
					}
				}
				return -1;
			}
			for ( int i = 0; i < iCount; ++i )
			{
				// Equality comes from ViewMan.Equals, which is also what uniqueness relies on; the
				// Guid key plays no part here.
				if ( value.Equals( l[i] ) )
				{
					return i ;
				}
			}
			return -1;
		}

		int IList.IndexOf( object value )
		{
			return IndexOf( ( ViewMan )value );
		}

		public int IndexOfKey( Guid key )
		{
			int iCount = _data.Count;
			ViewMan[] lItems = _data.Items;
			for ( int i = 0; i < iCount; ++i )
			{
				// Null slots are skipped so reading their ViewManGuid does not throw; the first
				// item with the key wins.
				if ( lItems[i] != null )
				{
					if ( key.Equals( lItems[ i].ViewManGuid) )
					{
						return i ;
					}
				}
			}
			return -1;
		}

		/// <summary>
		/// 任一指定索引指出的位置插入一個元素
		/// </summary>
		/// <param name="index">指定插入到哪一位置,如(index=1) ,就插入該list位置1</param>
		/// <param name="value">要插入的對象,類型ViewMan</param>
		public virtual void Insert( int index, ViewMan value )
		{
			int iCount = _data.Count;
			if ( index < 0 )
			{
				throw new ArgumentOutOfRangeException( "%A_1", index, "%A_0" );
			}
			// index may equal Count, which appends at the end.
			if ( index > iCount )
			{
				throw new ArgumentOutOfRangeException( "%A_1", index, "%A_2" );
			}
			if ( _data.IsUnique )
			{
				EnsureUnique( value );
			}
			// Grows before shifting so the shift has room; for example, Count 4 and index 1 move
			// items 1 to 3 into slots 2 to 4.
			if ( iCount == _data.Items.Length )
			{
				_data.SetMinimumCapacity( iCount + 1 );
			}
			if ( index < iCount)
			{
				Array.Copy( _data.Items, index, _data.Items, index + 1, iCount - index);
			}
			_data.Items[ index] = value;
			_data.Count++;
		}

		void IList.Insert( int index, object value )
		{
			Insert( index, ( ViewMan )value );
		}

		public static ViewManCollList ReadOnly( ViewManCollList collection )
		{
			if ( collection == null )
			{
				throw new ArgumentNullException( "%A%A" );
			}
			// The wrapper shares the source's Data, so later changes to the source show through it
			// while its own mutators throw.
			return ( ViewManCollList )new ReadOnlyList( collection._data );
		}

		public void Remove( ViewMan value )
		{
			int index;

			index = IndexOf( value );
			// An absent item is ignored silently; on a read-only list the throw only comes from
			// RemoveAt when the item is found.
			if ( index >= 0 )
			{
				RemoveAt( index );
			}
		}

		void IList.Remove( object value )
		{
			Remove( ( ViewMan )value );
		}

		/// <summary>
		/// remove list中指定位置的元素
		/// </summary>
		/// <param name="index"></param>
		public virtual void RemoveAt( int index )
		{
			if ( index < 0 )
			{
				throw new ArgumentOutOfRangeException( "%A_1", index, "%A_0" );
			}
			if ( index >= _data.Count )
			{
				throw new ArgumentOutOfRangeException( "%A_1", index, "%A1_1" );
			}
			Data data = _data;
			// Count drops first, so iOldsize is the index of the old last item; for Count 5 and
			// index 1, items 2 to 4 move to 1 to 3 and slot 4 is set to null.
			int iNewsize = --data.Count;
			int iOldsize = iNewsize;
			ViewMan[] l = _data.Items;
			if ( index < iOldsize )
			{
				Array.Copy( l, index + 1, l, index, iOldsize - index);
			}
			l[iOldsize] = null;
		}

		/// <summary>
		/// Removes a range of elements from this list. 
		/// </summary>
		/// <param name="index">Specifies the zero-based index of the first element to remove.</param>
		/// <param name="count">Specifies the number of elements to remove.</param>
		public virtual void RemoveRange( int index, int count )
		{
			if ( index < 0 )
			{
				throw new ArgumentOutOfRangeException( "%A_1", index, "%A_0" );
			}
			if ( count < 0 )
			{
				throw new ArgumentOutOfRangeException( "%A%A", count, "%A_0" );
			}
			if ( index + count > _data.Count )
			{
				throw new ArgumentException( "%A_ %A_%A" );
			}
			if ( count == 0 )
			{
				return;
			}
			// For Count 10, index 2 and count 3: Count becomes 7, items 5 to 9 move to 2 to 6, and
			// slots 7 to 9 are cleared.
			_data.Count -= count;
			if ( index < _data.Count )
			{
				Array.Copy( _data.Items, index + count, _data.Items, index, _data.Count - index);
			}
			Array.Clear( _data.Items, _data.Count, count);
		}

		public virtual void Reverse()
		{
			if ( _data.Count > 1 )
			{
				Array.Reverse( _data.Items, 0, _data.Count);
			}
		}

		public virtual void Reverse( int index, int count )
		{
			if ( index < 0 )
			{
				throw new ArgumentOutOfRangeException( "%A_1", index, "%A_0" );
			}
			if ( count < 0 )
			{
				throw new ArgumentOutOfRangeException( "%A%A", count, "%A_0" );
			}
			if ( index + count > _data.Count )
			{
				throw new ArgumentException( "%A_ %A_%A" );
			}
			if ( count > 1 && _data.Count > 1 )
			{
				Array.Reverse( _data.Items, index, count);
			}
		}

		public virtual void Sort()
		{
			if ( _data.Count > 1 )
			{
				// The default comparer is used, so the items must be comparable or Array.Sort
				// throws InvalidOperationException.
				Array.Sort<ViewMan >( _data.Items, 0, _data.Count);
			}
		}

		public virtual void Sort( IComparer comparer )
		{
			if ( _data.Count > 1 )
			{
				Array.Sort( _data.Items, 0, _data.Count, comparer);
			}
		}

		public virtual void Sort( int index, int count, IComparer comparer )
		{
			if ( index < 0 )
			{
				throw new ArgumentOutOfRangeException( "%A_1", index, "%A_0" );
			}
			if ( count < 0 )
			{
				throw new ArgumentOutOfRangeException( "%A%A", count, "%A_0" );
			}
			if ( index + count > _data.Count )
			{
				throw new ArgumentException( "%A_ %A_%A" );
			}
			if ( count > 1 && _data.Count > 1 )
			{
				Array.Sort( _data.Items, index, count, comparer);
			}
		}

		public ViewMan[] ToArray()
		{
			ViewMan[] array = new ViewMan[_data.Count];
			Array.Copy( _data.Items, array, _data.Count);
			return array;
		}

		public virtual void TrimToSize()
		{
			// On an empty list this leaves 16 slots, because SetCapacity turns 0 into 16.
			_data.SetCapacity( _data.Count);
		}

		private void AddRange( ViewMan[] collection, int collectionCount )
		{
			if ( collectionCount == 0 )
			{
				return ;
			}
			// If any item fails, nothing has been copied yet, so the list stays unchanged.
			if ( _data.IsUnique )
			{
				// Each item is checked against the list and against the items before it in the
				// incoming batch, before the copy.
				for ( int i = 0; i < collectionCount; ++i )
				{
					EnsureUnique( collection[i]);
					for ( int j = 0; j < i; ++j )
					{
						// The null test avoids calling Equals on null; two nulls in one batch also
						// count as duplicates.
						if ( collection[i] == null ? collection[j] == null : collection[i].Equals( collection[j] ) )
						{
							throw new NotSupportedException( "%A%A_1_%A_%A_1%A_%A%A_0_%A%A%A" );
						}
					}
				}
			}
			if ( _data.Count + collectionCount > _data.Items.Length )
			{
				// For example, Count 14 in 16 slots plus 5 items needs 19 and gets 32.
				_data.SetMinimumCapacity( _data.Count + collectionCount);
			}
			Array.Copy( collection, 0, _data.Items, _data.Count, collectionCount);
			_data.Count += collectionCount;
		}

		private void EnsureUnique()
		{
			ViewMan[] items = _data.Items;
			// Working from the end, each item must be its own first match; if IndexOf finds an
			// earlier equal item, the list has a duplicate. Slot 0 has nothing before it, so it is
			// skipped.
			for ( int loop = _data.Count - 1; loop > 0; loop-- )
			{
				if ( IndexOf( items[ loop]) < loop )
				{
					throw new InvalidOperationException( "%A%A_1_%A_%A_1%A_%A%A_0_%A%A%A" );
				}
			}
		}

		private void EnsureUnique( ViewMan value )
		{
			if ( IndexOf( value) >= 0 )
			{
				throw new NotSupportedException( "%A%A_1_%A_%A_1%A_%A%A_0_%A%A%A" );
			}
		}

		private void EnsureUnique( ViewMan value, int index )
		{
			// IndexOf returns the first match, so writing at index 3 a value equal to the item at
			// index 1 finds 1 and throws, while an equal value already at index 3 passes.
			int currentIndex = IndexOf( value);
			if ( currentIndex >= 0 )
			{
				if ( currentIndex != index )
				{
					throw new NotSupportedException( "%A%A_1_%A_%A_1%A_%A%A_0_%A%A%A" );
				}
			}
		}

		[NotObfuscateAttribute]
		[ Serializable ]
		private sealed class Data
		{
			public const int DefaultCapacity = 16;
			[NotObfuscateAttribute]
			public ViewMan[] Items;
			[NotObfuscateAttribute]
			public int Count;
			[NotObfuscateAttribute]
			public bool IsUnique;
			public Data()
			{
			}

			public void EnsureValidCopy( Array array, int arrayIndex )
			{
				if ( array == null )
				{
					throw new ArgumentNullException( "%A%A" );
				}
				if ( array.Rank > 1 )
				{
					throw new ArgumentException( "%A_ %A_ %A_3%A %A_%A_2%A_%A_8%A", "%A%A" );
				}
				// An empty list may copy into an empty array at index 0; without this early
				// return, the check that arrayIndex is less than the array length would reject
				// that case.
				if ( arrayIndex == 0 && Count == 0 )
				{
					return;
				}
				if ( arrayIndex < 0 )
				{
					throw new ArgumentOutOfRangeException( "%A_1_%A %A %A%A %A1 %A_1_%A %A%A %A_0", arrayIndex, "%A1" );
				}
				if ( arrayIndex >= array.Length)
				{
					throw new ArgumentException( "%A_ %A_ %A0 %A_ %A_%A %A1_0 %A_%A_0_%A%A_%A %A%A2", "%A_1_%A" );
				}
				// Enough room must remain from arrayIndex onward; for example, 5 items cannot go
				// into a 6-slot array at index 2.
				if ( Count > array.Length - arrayIndex )
				{
					throw new ArgumentException( "%A_ %A_%A %A_1_%A %A_1_%A %A_ %A_ %A_1 %A_ %A8 %A1_ %A_1_0 %A%A %A_1_%A_2", "%A%A" );
				}
			}

			/// <summary>
			/// 設定新陣列長度成 MAX(原陣列長度*2,minimumCapacity)，如果原陣列長度為0，就以16代替原陣列長度*2。
			/// </summary>
			/// <param name="minimumCapacity">需要設定的陣列長度</param>
			public void SetMinimumCapacity( int minimumCapacity )
			{
				// For example, 16 slots and a minimum of 17 give 32; 16 slots and a minimum of 40
				// give 40.
				int iCapacity = ( Items.Length == 0 ? 16 : Items.Length * 2);
				if ( iCapacity < minimumCapacity)
				{
					iCapacity = minimumCapacity;
				}
				SetCapacity( iCapacity);
			}

			/// <summary>
			/// 設定新陣列長度。長度為0時改用長度16。
			/// </summary>
			/// <param name="capacity">新的陣列長度</param>
			public void SetCapacity( int capacity )
			{
				if ( capacity == Items.Length)
				{
					return;
				}
				if ( capacity == 0 )
				{
					Items = new ViewMan[16];
					return;
				}
				// Only the first Count items are copied; a capacity below Count would make
				// Array.Copy throw, so callers refuse that value first.
				ViewMan[] newItems = new ViewMan[ capacity];
				Array.Copy( Items, newItems, Count);
				Items = newItems;
			}
		}

		[ Serializable ]
		private sealed class Enumerator : IViewManEnumerator, IEnumerator
		{
			private readonly Data _data;
			/// <summary>
			/// The Count seen when the enumerator was made or last reset; only a change in Count is
			/// noticed, so replacing an item through the indexer goes unnoticed.
			/// </summary>
			private int _count;
			private int _index;
			internal Enumerator( Data data )
			{
				_data = data;
				_count = data.Count;
				_index = -1;
			}

			public ViewMan Current
			{
				get
				{
					if ( _index < 0 || _index >= _data.Count )
					{
						throw new InvalidOperationException( "%A%A_%A_3 %A%A %A%A_3_%A_1_%A%A%A_1" );
					}
					return _data.Items[ _index];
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
				if ( _count != _data.Count )
				{
					throw new InvalidOperationException( "%A_1_ %A_0_%A %A_\\ %A_1_%A_ %A1_%A%A-%A- %A0-%A_%A_3%A_0_%A%A_%A_&_%A_ %A %A_ %A %A_3_%A_ %A %A_0_0%A8 %A_._%A5_-%A%A9%A2_3%A%A%A%A%A2A%A%A5%A%A_3%A%A_%A%A_2%A%A_ %A1_<%A_%A%A_.%A_-%A0*%A_5_>%A_ %A_1_%A%A %A1 %A1_%A %A%A_ %A4 %A_5_%A)=%A)_%A_%A_)^%A_ %A%A%A_$%A_)3%A%A" );
				}
				// Moving past the snapshot count returns false and leaves _index past the end, so
				// Current throws after that.
				return ( ++_index < _count);
			}

			public void Reset()
			{
				// Taking a fresh snapshot of Count lets the enumerator run again after the list
				// has been changed.
				_count = _data.Count;
				_index = -1;
			}
		}

		/// <summary>
		/// Lets reads and searches go to the base class but overrides every mutator to throw
		/// NotSupportedException; Copy is not overridden and returns a writable list of clones.
		/// </summary>
		private sealed class ReadOnlyList : ViewManCollList
		{
			public ReadOnlyList( Data collection ):
				base( collection)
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
					throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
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
					throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
				}
			}

			public override ViewMan this[ int index]
			{
				get
				{
					return base[ index];
				}
				set
				{
					throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
				}
			}

			public override int Add( ViewMan value )
			{
				throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
			}

			public override void AddRange( ViewManCollList collection )
			{
				throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
			}

			public override void AddRange( ViewMan[] array )
			{
				throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
			}

			public override void Clear()
			{
				throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
			}

			public override object Clone()
			{
				// base.Clone copies the items into new storage, so the result is a read-only list
				// that no longer shares Data with the source.
				return new ReadOnlyList( ( ( ViewManCollList )base.Clone( ) )._data);
			}

			public override void Insert( int index, ViewMan value )
			{
				throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
			}


			public override void RemoveAt( int index )
			{
				throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
			}

			public override void RemoveRange( int index, int count )
			{
				throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
			}

			public override void Reverse()
			{
				throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
			}

			public override void Reverse( int index, int count )
			{
				throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
			}

			public override void Sort()
			{
				throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
			}

			public override void Sort( IComparer comparer )
			{
				throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
			}

			public override void Sort( int index, int count, IComparer comparer )
			{
				throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
			}

			public override void TrimToSize()
			{
				throw new NotSupportedException( "%A0 %A_%A) %A_%A_ %A1 %A_1_%A_^%A1+%A" );
			}
		}
	}
}
