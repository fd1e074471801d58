/*
 * Keeps PlugInData references in a growable array and offers typed and non-generic list access, an
 * optional no-duplicates mode and a read-only view. All storage state (the array, the live count
 * and the uniqueness flag) lives in one nested Data object. The list, its read-only wrapper and
 * its enumerators each hold a reference to that same object, so a change made through the list is
 * seen by all of them. Mutators validate their arguments, grow the array through
 * Data.EnsureCapacity when it is full, shift elements with Array.Copy and null out freed slots.
 * While IsUnique is set, adds, inserts and indexer writes first run an equality check through
 * IndexOf.
 */
using System;
using System.Collections;
using Brivelin.CyCore.PlugIn;


namespace Brivelin.CyCore.Collections
{
	[Serializable()]
	public class PlugInDataList : IPlugInDataList, IPlugInDataCollection, IList, ICollection, IEnumerable, ICloneable
	{
		/// <summary>
		/// Lets the read-only wrapper reuse an existing Data instance instead of copying it, so the
		/// wrapper and the source list share one storage.
		/// </summary>
		private PlugInDataList( Data aData )
		{
			_data = aData;
		}


		/// <summary>
		/// Holds the shared state. Only the first Count slots of Items are live, and the slots
		/// after them are expected to be null.
		/// </summary>
		[Serializable()]
		[NineRays.Obfuscator.NotObfuscate]
		private sealed class Data
		{
			[NineRays.Obfuscator.NotObfuscate]
			public const int DefaultCapacity = 16;

			[NineRays.Obfuscator.NotObfuscate]
			public PlugInData[] Items;
			[NineRays.Obfuscator.NotObfuscate]
			public int Count;
			[NineRays.Obfuscator.NotObfuscate]
			public bool IsUnique;


			public Data()
			{
			}
			

			/// <summary>
			/// Validates CopyTo arguments in order: null, rank, then an early accept when an empty
			/// list is copied at index 0. Because of that early accept, an empty list can be copied
			/// into a zero-length array, which the arrayIndex &gt;= array.Length check would
			/// otherwise reject.
			/// </summary>
			public void EnsureCopyToArgs( Array array, int arrayIndex )
			{
				if ( array == null )
					throw new ArgumentNullException( "array" );
				if ( array.Rank > 1 )
					throw new ArgumentException( "Das Array ist mehrdimensional.", "array" );
				if ( arrayIndex == 0 && this.Count == 0 )
					return;
				if ( arrayIndex < 0 )
					throw new ArgumentOutOfRangeException( "arrayIndex", arrayIndex, "Der Wert darf nicht negativ sein." );
				if ( arrayIndex >= array.Length )
					throw new ArgumentException( "arrayIndex muss ein gültiger Wert in das Array sein.", "arrayIndex" );
				if ( this.Count > array.Length - arrayIndex )
					throw new ArgumentException( "Die Anzahl der zu kopierenden Elemente ist größer als der von der Quelle bis zum Ende verfügbare Raum.", "array" );
			}


			/// <summary>
			/// Doubles the array, or starts at DefaultCapacity if it is empty, and uses the
			/// requested size when doubling is too small. Example: 16 slots, full, Add needs 17, so
			/// the array grows to 32. Adding 40 items to an empty 16-slot list gives 32 &lt; 40, so
			/// it grows to 40.
			/// </summary>
			public void EnsureCapacity( int newCapacity )
			{
				int capacity = ( this.Items.Length == 0 ) ? Data.DefaultCapacity : this.Items.Length * 2;

				if ( capacity < newCapacity ) 
					capacity = newCapacity;

				this.ChangeCapacity( capacity );
			}


			public void ChangeCapacity( int capacity )
			{
				if ( capacity == this.Items.Length ) 
					return;
				
				// A request for zero slots allocates DefaultCapacity slots instead of an empty
				// array, so TrimToSize on an empty list leaves 16 slots.
				if ( capacity == 0 )
				{
					this.Items = new PlugInData[Data.DefaultCapacity];
					return;
				}

				PlugInData[] objArray = new PlugInData[capacity];

				// Copies only the live items, so the caller must ensure capacity >= Count. The
				// Capacity setter checks this before calling.
				Array.Copy( this.Items, objArray, this.Count );

				this.Items = objArray;
			}
		}
		

		/// <summary>
		/// Shares the wrapped list's Data, so later changes to the source list show through this
		/// view. Every virtual mutator throws. Remove is not virtual but calls RemoveAt, so it
		/// throws only when the value is found and returns quietly otherwise.
		/// </summary>
		private sealed class ReadOnlyPlugInDataList : PlugInDataList
		{
	 
			public ReadOnlyPlugInDataList( Data aData ) : base( aData )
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
					throw new NotSupportedException( "List is read only" );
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
					throw new NotSupportedException( "List is read only" ); 
				}
			}


			public override PlugInData this[int index]
			{
				get 
				{ 
					return base[ index ];
				}

				set 
				{
					throw new NotSupportedException( "List is read only" );
				}
			}


			public override int Add( PlugInData value )
			{
				throw new NotSupportedException( "List is read only" );
			}
	

			public override void AddRange( PlugInDataList collection )
			{
				throw new NotSupportedException( "List is read only" );
			}
		 

			public override void AddRange( PlugInData[] array )
			{
				throw new NotSupportedException( "List is read only" );
			}

			
			public override void Clear()
			{
				throw new NotSupportedException( "List is read only" );
			}


			/// <summary>
			/// The base Clone builds an independent copy, and this wraps that copy's Data, so the
			/// clone stays read-only and is detached from the original source.
			/// </summary>
			public override object Clone()
			{
				return new ReadOnlyPlugInDataList( ( ( PlugInDataList ) base.Clone() )._data );
			}


			public override void Insert( int index, PlugInData value )
			{
				throw new NotSupportedException( "List is read only" );
			}

			
			public override void RemoveAt( int index )
			{
				throw new NotSupportedException( "List is read only" );
			}
			 

			public override void RemoveRange( int index, int count )
			{
				throw new NotSupportedException( "List is read only" );
			}


			public override void Reverse()
			{
				throw new NotSupportedException( "List is read only" );
			}


			public override void Reverse( int index, int count )
			{
				throw new NotSupportedException( "List is read only" );
			}


			public override void Sort()
			{
				throw new NotSupportedException( "List is read only" );
			}


			public override void Sort( IComparer comparer )
			{
				throw new NotSupportedException( "List is read only" );
			}


			public override void Sort( int index, int count, IComparer comparer )
			{
				throw new NotSupportedException( "List is read only" );
			}


			public override void TrimToSize()
			{
				throw new NotSupportedException( "List is read only" );
			}
		}
	
	
		/// <summary>
		/// Walks the shared Data directly. A change is recognised only by comparing the Count
		/// captured at creation or Reset with the live Count.
		/// </summary>
		[Serializable()]
		private sealed class Enumerator : IPlugInDataEnumerator, IEnumerator
		{
			private readonly Data m_Data;

			private int m_Count;

			private int m_Index;


			internal Enumerator( Data aData )
			{
				m_Data = aData;
				m_Count = aData.Count;
				// Starts before the first item, so MoveNext must be called before Current.
				m_Index = -1;
			}


			public PlugInData Current
			{
				get 
				{
					// Bounds are checked against the live Count, so reading Current before
					// MoveNext or after the last item throws.
					if ( m_Index < 0 || m_Index >= m_Data.Count )
						throw new InvalidOperationException( "Enumeration not started" );
					return m_Data.Items[ m_Index ];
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
				if ( m_Count != m_Data.Count )
					throw new InvalidOperationException( "List is modified" );
				// Pre-increments and then compares. Example: with Count 2 the calls yield index 0
				// (true), 1 (true) and 2 (false).
				return ( ++m_Index < m_Count );
			}


			public void Reset()
			{
				m_Count = m_Data.Count;
				m_Index = -1;
			}
		}


		[NineRays.Obfuscator.NotObfuscate]
		private readonly Data _data;


		/// <summary>
		/// Starts with DefaultCapacity slots.
		/// </summary>
		public PlugInDataList()
		{
			_data = new Data();
			_data.Items = new PlugInData[Data.DefaultCapacity];
		}


		/// <summary>
		/// A capacity of 0 yields an empty array, and the first Add then grows it to
		/// DefaultCapacity.
		/// </summary>
		public PlugInDataList( int capacity )
		{
			if ( capacity < 0 )
				throw new ArgumentOutOfRangeException( "capacity", capacity, "Der Wert darf nicht negativ sein." );
			_data = new Data();
			_data.Items = new PlugInData[capacity];
		}


		/// <summary>
		/// Passes the source Count explicitly so that only live items are copied, not the spare
		/// slots of the source array.
		/// </summary>
		public PlugInDataList( PlugInDataList collection )
		{
			if ( collection == null )
				throw new ArgumentNullException( "collection" );
			_data = new Data();
			_data.Items = new PlugInData[collection.Count];
			this.AddRange( collection._data.Items, collection.Count );
		}


		public PlugInDataList( PlugInData[] array )
		{
			if ( array == null )
				throw new ArgumentNullException( "array" );
			_data = new Data();
			_data.Items = new PlugInData[array.Length];
			this.AddRange( array, array.Length );
		}


		public virtual int Capacity
		{
			get 
			{ 
				return _data.Items.Length; 
			}

			// Rejects any value below Count, so the shrink inside ChangeCapacity never drops live
			// items.
			set 
			{
				if ( value < _data.Count )
					throw new ArgumentOutOfRangeException( "capacity", value, "Der Wert muss größer sein als Anzahl aktuell enthaltender Elemente." );
				_data.ChangeCapacity( value );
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

			// Switching uniqueness on first scans the existing items and throws on a duplicate,
			// leaving the flag unchanged. Switching it off does no check.
			set
			{
				if ( value == _data.IsUnique )
					return;

				if ( value )
					this.EnsureUniqueness();

				_data.IsUnique = value;
			}
		}


		public virtual PlugInData this[int index]
		{
			get 
			{ 
				if ( index < 0 )
					throw new ArgumentOutOfRangeException( "index", index, "Der Wert darf nicht negativ sein." );
				if ( index >= _data.Count )
					throw new ArgumentOutOfRangeException( "index", index, "Der Wert muss unterhalb von Count liegen." );
				return _data.Items[ index ];
			}

			set 
			{
				if ( index < 0 )
					throw new ArgumentOutOfRangeException( "index", index, "Der Wert darf nicht negativ sein." );
				if ( index >= _data.Count )
					throw new ArgumentOutOfRangeException( "index", index, "Der Wert muss unterhalb von Count liegen." );

				// Passing index allows writing a value that is equal to the one already stored in
				// that slot.
				if ( _data.IsUnique )
					this.EnsureUnique( value, index );

				_data.Items[ index ] = value;
			}
		}


		object IList.this[int index]
		{
			get 
			{ 
				return this[ index ];
			}

			set 
			{
				this[ index ] = ( PlugInData ) value;
			}
		}


		/// <summary>
		/// Returns the shared Data, so a list and its read-only wrappers lock on the same object.
		/// </summary>
		public object SyncRoot
		{
			get
			{ 
				return _data; 
			}
		}


		public virtual int Add( PlugInData value )
		{
			if ( _data.IsUnique )
				this.EnsureUnique( value );

			int itemCount = _data.Count;

			if ( itemCount == _data.Items.Length )
				_data.EnsureCapacity( itemCount + 1 );

			_data.Items[ itemCount ] = value;

			// The post-increment returns the new item's index. Example: Count 3 stores at slot 3,
			// returns 3 and leaves Count at 4.
			return _data.Count++;
		}


		int IList.Add( object value )
		{
			return this.Add( ( PlugInData ) value );
		}


		public virtual void AddRange( PlugInDataList collection )
		{
			if ( collection == null )
				throw new ArgumentNullException( "collection" );
			// If IsUnique is set and the list is non-empty, adding the list to itself throws,
			// because its first item is already found.
			this.AddRange( collection._data.Items, collection.Count );
		}


		public virtual void AddRange( PlugInData[] array )
		{
			if ( array == null )
				throw new ArgumentNullException( "array" );
			this.AddRange( array, array.Length );
		}


		/// <summary>
		/// Searches only the live range. A miss returns a negative number, the bitwise complement
		/// of the insertion point, as Array.BinarySearch does.
		/// </summary>
		public int BinarySearch( PlugInData value, IComparer comparer )
		{
			return Array.BinarySearch( _data.Items, 0, _data.Count, value, comparer );
		}


		public int BinarySearch( int index, int count, PlugInData value, IComparer comparer )
		{
			if ( index < 0 )
				throw new ArgumentOutOfRangeException( "index", index, "Der Wert darf nicht negativ sein." );
			if ( count < 0 )
				throw new ArgumentOutOfRangeException( "count", count, "Der Wert darf nicht negativ sein." );
			if ( ( index + count ) > _data.Count )
				throw new ArgumentException( "index and count do not denote a valid range in the list" );
			return Array.BinarySearch( _data.Items, index, count, value, comparer );
		}

	
		public virtual void Clear()
		{
			if ( _data.Count == 0 )
				return;

			// Nulls the live slots so the array no longer references the removed items. The
			// capacity is kept.
			Array.Clear( _data.Items, 0, _data.Count );
	 
			_data.Count = 0;
		}

	
		/// <summary>
		/// Copies the references, not the PlugInData objects, together with Count and the IsUnique
		/// flag. An empty list clones to a zero-length array.
		/// </summary>
		public virtual object Clone()
		{
			PlugInDataList cloned = new PlugInDataList( _data.Count );

			Array.Copy( _data.Items, 0, cloned._data.Items, 0, _data.Count );
	
			cloned._data.Count = _data.Count;
			cloned._data.IsUnique = _data.IsUnique;
			
			return cloned;
		}


		public bool Contains( PlugInData value )
		{
			return ( this.IndexOf( value ) > -1 );
		}


		bool IList.Contains( object value )
		{
			return this.Contains( ( PlugInData ) value );
		}


		public void CopyTo( PlugInData[] array )
		{
			( ( ICollection ) this ).CopyTo( array, 0 );
		}


		public void CopyTo( PlugInData[] array, int arrayIndex )
		{
			( ( ICollection ) this ).CopyTo( array, arrayIndex );
		}


		/// <summary>
		/// The typed CopyTo overloads both route here, so they share the same argument checks.
		/// </summary>
		void ICollection.CopyTo( Array array, int arrayIndex )
		{
			_data.EnsureCopyToArgs( array, arrayIndex );
			Array.Copy( _data.Items, 0, array, arrayIndex, _data.Count );
		}


		public IPlugInDataEnumerator GetEnumerator()
		{
			return new Enumerator( _data );
		}


		IEnumerator IEnumerable.GetEnumerator()
		{
			return ( IEnumerator ) this.GetEnumerator();
		}


		public int IndexOf( PlugInData value )
		{
			int itemCount = _data.Count;
			PlugInData[] items = _data.Items;

			// Null is matched by reference. Any other value is compared with its own Equals
			// against each stored item, and the first match wins.
			if ( value == null )
			{
				for ( int i = 0; i < itemCount; i++ )
					if ( items[ i ] == null )
						return i;
				return -1;
			}

			for ( int i = 0; i < itemCount; i++ )
				if ( value.Equals( items[ i ] ) )
					return i;
			
			return -1;
		}


		int IList.IndexOf( object value )
		{
			return this.IndexOf( ( PlugInData ) value );
		}


		public virtual void Insert( int index, PlugInData value )
		{
			int itemCount = _data.Count;

			if ( index < 0 )
				throw new ArgumentOutOfRangeException( "index", index, "Der Wert darf nicht negativ sein." );
			if ( index > itemCount )
				throw new ArgumentOutOfRangeException( "index", index, "Der Wert darf nicht größer als Count sein." );

			if ( _data.IsUnique )
				this.EnsureUnique( value );

			if ( itemCount == _data.Items.Length )
				_data.EnsureCapacity( itemCount + 1 );

			// Shifts the tail right by one before the write. Example: Count 3, index 1 moves slots
			// 1..2 to 2..3. Inserting at Count skips the shift and appends.
			if ( index < itemCount )
				Array.Copy( _data.Items, index, _data.Items, index + 1, itemCount - index );

			_data.Items[ index ] = value;
			_data.Count++;
		}


		void IList.Insert( int index, object value )
		{
			this.Insert( index, ( PlugInData ) value );
		}


		/// <summary>
		/// Wraps the list without copying it: the result reflects later changes made through the
		/// original.
		/// </summary>
		public static PlugInDataList ReadOnly( PlugInDataList collection )
		{
			if ( collection == null )
				throw new ArgumentNullException( "collection" );
			return new ReadOnlyPlugInDataList( collection._data );
		}


		public void Remove( PlugInData value )
		{
			int index = this.IndexOf( value );
			if ( index > -1 )
				this.RemoveAt( index );
		}


		void IList.Remove( object value )
		{
			this.Remove( ( PlugInData ) value );
		}


		public virtual void RemoveAt( int index )
		{
			if ( index < 0 )
				throw new ArgumentOutOfRangeException( "index", index, "Der Wert darf nicht negativ sein." );
			if ( index >= _data.Count )
				throw new ArgumentOutOfRangeException( "index", index, "Der Wert muss unterhalb von Count liegen." );

			Data dataRef = _data;
			// Count is decremented first, so itemCount becomes the index of the last slot that
			// must be cleared. Example: Count 4, index 1 gives itemCount 3, moves slots 2..3 down
			// to 1..2, then nulls slot 3.
			int itemCount = --dataRef.Count;
			PlugInData[] items = _data.Items;

			if ( index < itemCount )
				Array.Copy( items, index + 1, items, index, itemCount - index );

			items[ itemCount ] = null;
		}


		public virtual void RemoveRange( int index, int count )
		{
			if ( index < 0 )
				throw new ArgumentOutOfRangeException( "index", index, "Der Wert darf nicht negativ sein." );
			if ( count < 0 )
				throw new ArgumentOutOfRangeException( "count", count, "Der Wert darf nicht negativ sein." );
			if ( ( index + count ) > _data.Count )
				throw new ArgumentException( "index and count do not denote a valid range in the list" );
			if ( count == 0 )
				return;

			// Example: Count 10, index 2, count 3 gives Count 7, moves the five items from slot 5
			// down to slot 2, then clears slots 7..9.
			_data.Count -= count;

			if ( index < _data.Count )
				Array.Copy( _data.Items, index + count, _data.Items, index, _data.Count - index );

			Array.Clear( _data.Items, _data.Count, count );
		}


		public virtual void Reverse()
		{
			if ( _data.Count > 1 )
				Array.Reverse( _data.Items, 0, _data.Count );
		}


		public virtual void Reverse( int index, int count )
		{
			if ( index < 0 )
				throw new ArgumentOutOfRangeException( "index", index, "Der Wert darf nicht negativ sein." );
			if ( count < 0 )
				throw new ArgumentOutOfRangeException( "count", count, "Der Wert darf nicht negativ sein." );
			if ( ( index + count ) > _data.Count )
				throw new ArgumentException( "index and count do not denote a valid range in the list" );

			if ( count > 1 && _data.Count > 1 )
				Array.Reverse( _data.Items, index, count );
		}


		/// <summary>
		/// Without a comparer, each element's IComparable implementation decides the order.
		/// </summary>
		public virtual void Sort()
		{
			if ( _data.Count > 1 )
				Array.Sort( _data.Items, 0, _data.Count );
		}


		public virtual void Sort( IComparer comparer )
		{
			if ( _data.Count > 1 )
				Array.Sort( _data.Items, 0, _data.Count, comparer );
		}


		public virtual void Sort( int index, int count, IComparer comparer )
		{
			if ( index < 0 )
				throw new ArgumentOutOfRangeException( "index", index, "Der Wert darf nicht negativ sein." );
			if ( count < 0 )
				throw new ArgumentOutOfRangeException( "count", count, "Der Wert darf nicht negativ sein." );
			if ( ( index + count ) > _data.Count )
				throw new ArgumentException( "index and count do not denote a valid range in the list" );

			if ( count > 1 && _data.Count > 1 )
				Array.Sort( _data.Items, index, count, comparer );
		}


		/// <summary>
		/// Returns an array of exactly Count elements, excluding spare capacity.
		/// </summary>
		public PlugInData[] ToArray()
		{
			PlugInData[] array = new PlugInData[_data.Count];
			Array.Copy( _data.Items, array, _data.Count );
			return array;
		}


		/// <summary>
		/// Shrinks the array to Count. An empty list gets DefaultCapacity slots, as ChangeCapacity
		/// allows.
		/// </summary>
		public virtual void TrimToSize()
		{
			_data.ChangeCapacity( _data.Count );
		}


		private void AddRange( PlugInData[] array, int arrayCount )
		{
			// All uniqueness checks finish before any copying, so a duplicate leaves the list
			// unchanged. They compare against items already in this list and against the
			// earlier items of the same batch.
			if ( arrayCount == 0 )
				return;

			// Two null entries count as duplicates of each other in this pairwise scan.
			if ( _data.IsUnique )
				for ( int i = 0; i < arrayCount; i++ )
				{
					this.EnsureUnique( array[ i ] );
					for ( int j = 0; j < i; j++ )
						if ( array[ i ] == null ? array[ j ] == null : array[ i ].Equals( array[ j ] ) )
							throw new NotSupportedException( "List has unique items." );
				}

			// Grows only when the batch does not fit in the free slots after Count.
			if ( _data.Count + arrayCount > _data.Items.Length )
				_data.EnsureCapacity( _data.Count + arrayCount );

			Array.Copy( array, 0, _data.Items, _data.Count, arrayCount );

			_data.Count += arrayCount;
		}


		private void EnsureUniqueness()
		{
			PlugInData[] items = _data.Items;

			// Scans from the end: IndexOf returns the first match, so a result below i shows that
			// an equal item appears earlier. Example: [A, B, A] fails at i = 2, where IndexOf
			// gives 0.
			for ( int i = _data.Count - 1; i > 0; i-- )
				if ( this.IndexOf( items[ i ] ) < i )
					throw new InvalidOperationException( "Combining list with duplicate values" );
		}


		private void EnsureUnique( PlugInData value )
		{
			if ( this.IndexOf( value ) > -1 )
				throw new NotSupportedException( "List has unique items." );
		}


		/// <summary>
		/// Throws only when an equal item sits at a different index, so replacing a slot with an
		/// equal value passes.
		/// </summary>
		private void EnsureUnique( PlugInData value, int index )
		{
			int currentIndex = this.IndexOf( value );
			if ( currentIndex > -1 )
				if ( currentIndex != index )
					throw new NotSupportedException( "List has unique items." );
		}
	}
}
