using System;
using System.Collections;
using NineRays.Obfuscator;

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// A simple, strongly typed collection of zero-based indexed <see cref="BaseObject"/> objects 
	/// and a complete implementation of <see cref="CyCore.Collections.IIBaseObjectList"/> interface.
	/// </summary>
	[Serializable]
	//------------------------------
	public class BaseObjectCollList : IIBaseObjectList, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable
	//------------------------------

	{
		/// <summary>
		/// <see cref="CyCore.Collections.BaseObjectCollList"/> Class constructor.
		/// </summary>
		/// <remarks>
		/// Initializes a new instance of the <see cref="CyCore.Collections.BaseObjectCollList"/> class that is empty and has the default initial capacity. 
		/// </remarks>
		public BaseObjectCollList()
		{
			_data = new Data();
			_data.Items = new IBaseObject[Data.DefaultCapacity];
		}

		/// <summary>
		/// <see cref="CyCore.Collections.BaseObjectCollList"/> Class constructor.
		/// </summary>
		/// <remarks>
		/// Initializes a new instance of the <see cref="CyCore.Collections.BaseObjectCollList"/> class that is empty and has the specified initial capacity.
		/// </remarks>
		/// <param name="capacity">The number of elements that the new list can initially store.</param>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b><paramref name="capacity"/></b> parameter is less than zero.
		/// </exception>
		public BaseObjectCollList( int capacity )
		{
			if( capacity < 0 )
				throw new ArgumentOutOfRangeException( A.A.L( "ENG:capacity parameter is less then zero" ),
													   capacity,
													   A.A.L( "ENG:InvalidArgument" ) );

			_data = new Data();

			_data.Items = new IBaseObject[capacity];
		}

		/// <summary>
		/// <see cref="CyCore.Collections.BaseObjectCollList"/> Class constructor.
		/// </summary>
		/// <remarks>
		/// Initializes a new instance of the <see cref="CyCore.Collections.BaseObjectCollList"/> class 
		/// that contains elements copied from the specified collection.
		/// </remarks>
		/// <param name="collection">The collection whose elements are copied to new list.</param>
		/// <exception cref="System.ArgumentNullException">
		/// <paramref name="collection"/> parameter is null
		/// </exception>
		public BaseObjectCollList( BaseObjectCollList collection )
		{
			if( collection == null )
				throw new ArgumentNullException( A.A.L( "ENG:collection parameter is a null reference" ) );

			_data = new Data();
			// The array is sized exactly to the source Count. With a zero Count it is empty, and
			// the first Add then grows it to DefaultCapacity.
			_data.Items = new IBaseObject[collection.Count];

			AddRangeInternal( collection._data.Items, collection.Count );

			// This constructor copies Tag but leaves IsUnique at its default of false, unlike
			// Clone.
			this.tag = collection.tag;
		}

		/// <summary>
		/// <see cref="CyCore.Collections.BaseObjectCollList"/> Class constructor.
		/// </summary>
		/// <remarks>
		/// Initializes a new instance of the <see cref="CyCore.Collections.BaseObjectCollList"/> class 
		/// that contains elements copied from the specified array.
		/// </remarks>
		/// <param name="array">The array whose elements are copied to new list.</param>
		/// <exception cref="System.ArgumentNullException">
		/// <paramref name="array"/> parameter is null
		/// </exception>
		public BaseObjectCollList( IBaseObject[] array )
		{
			if( array == null )
				throw new ArgumentNullException( A.A.L( "ENG:array parameter is a null reference" ) );

			_data = new Data();
			_data.Items = new IBaseObject[array.Length];

			AddRangeInternal( array, array.Length );
		}

		/// <summary>
		///  Privare class constructor. 
		/// </summary>
		private BaseObjectCollList( Data data )
		{
			_data = data;
		}

		#region Properties

		#region IIBaseObjectCollection members

		#region [Capacity]
		/// <summary>
		/// Property <b>Capacity</b> specifies the number of elements the collection can store.
		/// </summary>
		/// <remarks>
		/// Capacity is the total number of elements that the collection can accommodate 
		/// before it must allocate more memory. 
		/// Increasing a value enlarges the capacity so the collection can accomodate more elements.
		/// </remarks>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// Capacity is set to a value that is less than <b>Count</b>.
		/// </exception>
		/// <exception cref="OutOfMemoryException">
		/// There is not enough memory available on the system.
		/// </exception>
		public virtual int Capacity
		{
			get
			{
				return _data.Items.Length;
			}
			set
			{
				// Shrinking below Count is refused so that no element is dropped.
				if( value < _data.Count )
					throw new ArgumentOutOfRangeException(
						A.A.L( "ENG:Capacity is set to a value that is less than current Count" ),
						value,
						A.A.L( "ENG:ArgumentOutOfRange_SmallCapacity" ) );

				_data.SetCapacity( value );
			}
		}
		#endregion

		#region [Count]
		/// <summary>
		/// Read-only property <b>Count</b> returns the number of elements contained in the collection.
		/// </summary>
		/// <remarks>
		/// Set the <b>Capacity</b> property explicitly if you need to avoid multiple reallocations 
		/// when you intend to add a large number of elements. 
		/// If you're simply initializing a new collection, define new one with enough <b>Capacity</b>.
		/// </remarks>
		public int Count
		{
			get
			{
				return _data.Count;
			}
		}
		#endregion

		#region [IsFixedSize]
		/// <summary>
		/// Property <b>IsFixedSize</b> get attribute of fixed-size collection. 
		/// <para></para>
		/// <b>BaseObjectCollList.IsFixedSize</b> property returns FALSE. 
		/// </summary>
		public virtual bool IsFixedSize
		{
			get
			{
				return false;
			}
		}
		#endregion

		#region [IsReadOnly]
		/// <summary>
		/// Property <b>IsReadOnly</b> get attribute ofsimple readonly collection. 
		/// <para></para>
		/// <b>BaseObjectCollList.IsReadOnly</b> property returns FALSE. 
		/// </summary>
		public virtual bool IsReadOnly
		{
			get
			{
				return false;
			}
		}
		#endregion

		#region [IsSynchronized]
		/// <summary>
		/// Property <b>IsSynchronized</b> get attribute of collection in context, thread-safe.
		/// <para></para>
		/// For any collection, it returns FALSE.
		/// </summary>
		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}
		#endregion

		#region [IsUnique]
		/// <summary>
		/// Property <b>IsUnique</b> get/set attribute to avoid duplication of objects in the collection.
		/// </summary>
		/// <remarks>
		/// By default, this collection allows different elements contaning same object.
		/// </remarks>
		public virtual bool IsUnique
		{
			get
			{
				return _data.IsUnique;
			}
			set
			{
				// nothing to do
				if( value == _data.IsUnique )
					return;

				// Turning uniqueness on scans the current contents first. Turning it off needs no
				// check.
				if( value == true )
					Is_Unique();

				_data.IsUnique = value;
			}
		}
		#endregion

		#region [ItemByKey]
		/// <summary>
		/// Read-only indexer to access elements in the collection by the GUID of the object.
		/// </summary>
		/// <remarks>
		/// <b>ItemByKey</b> is a read-only indexer. If you want to set value to that partecular item, 
		/// use <see cref="CyCore.Collections.BaseObjectCollList.GetByKey"/> method.
		/// <para></para>
		/// To ensure better performance in searching an element, please set <see cref="IIBaseObjectCollection.IsUnique"/> property.
		/// </remarks>
		public IBaseObject this[Guid key]
		{
			get
			{
				return this.GetByKey( key );
			}
		}
		#endregion

		#region [ItemByIndex]
		/// <summary>
		/// Indexer to access elements in the collection by position.
		/// </summary>
		/// <remarks>
		/// <para>Zero-based index of the element to get or set.</para>
		/// </remarks>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <para><b>ArgumentOutOfRange_Index</b> - Index is less than zero.</para> 
		/// <para>-or-</para> 
		/// <para>Index is equal to or greater than <b>IIBaseObjectCollection.Count</b>.</para>
		/// </exception>
		public virtual IBaseObject this[int index]
		{
			get
			{
				if( index < 0 )
					throw new ArgumentOutOfRangeException( A.A.L( "ENG:index parameter is less than zero" ),
														   index,
														   A.A.L( "ENG:InvalidArgument" ) );

				if( index >= _data.Count )
					throw new ArgumentOutOfRangeException( A.A.L( "ENG:index parameter is greater than or equal to Count" ),
														   index,
														   A.A.L( "ENG:ArgumentOutOfRange_Index" ) );

				return _data.Items[index];
			}
			set
			{
				if( index < 0 )
					throw new ArgumentOutOfRangeException( A.A.L( "ENG:index parameter is less than zero" ),
														   index,
														   A.A.L( "ENG:InvalidArgument" ) );

				if( index >= _data.Count )
					throw new ArgumentOutOfRangeException( A.A.L( "ENG:index parameter is greater than or equal to Count" ),
														   index,
														   A.A.L( "ENG:ArgumentOutOfRange_Index" ) );

				// With IsUnique set, the same value may be written back to its own slot, but an
				// equal value at another position is rejected.
				if( _data.IsUnique == true )
					CheckNotUnique( value, index );

				_data.Items[index] = value;
			}
		}
		#endregion

		#region [SyncRoot]
		/// <summary>
		/// <b>SyncRoot</b> is the root object of the synchronized collection of object.
		/// </summary>
		public object SyncRoot
		{
			get
			{
				// Returns the shared Data instance, so a list and its read-only views expose the
				// same SyncRoot.
				return this._data;
			}
		}
		#endregion

		#region [Tag]
		/// <summary>
		/// Property <b>Tag</b> could be useful to store your own tags for the collection.
		/// </summary>
		public object Tag
		{
			get
			{
				return tag;
			}
			set
			{
				tag = value;
			}
		}
		#endregion

		#endregion // IIBaseObjectCollection members

		#region IList members

		#region [IIBaseObjectList.ItemByIndex]
		/// <summary>
		/// Indexer to access elements in the collection by position with <see cref="System.Object"/> parameter.
		/// </summary>
		/// <remarks>
		/// <para>Zero-based index of the element to get or set.</para>
		/// </remarks>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <para><b>ArgumentOutOfRange_Index</b> - Index is less than zero.</para> 
		/// <para>-or-</para> 
		/// <para>Index is equal to or greater than <b>IIBaseObjectCollection.Count</b>.</para>
		/// </exception>
		object IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				this[index] = (IBaseObject)value;
			}
		}
		#endregion

		#endregion // IList members

		#endregion // Properties

		#region [BaseObjectCollList.Data]
		[Serializable]
		[NotObfuscate]
		private sealed class Data
		{
			[NotObfuscate]
			public const int DefaultCapacity =  16;

			[NotObfuscate]
			public IBaseObject[] Items;
			[NotObfuscate]
			public int Count;
			[NotObfuscate]
			public bool IsUnique;

			public Data()
			{
			}

			/// <summary>
			/// Validates the target only and copies nothing; ICollection.CopyTo does the copy
			/// afterwards. An empty list copied at index 0 passes even into a zero-length array,
			/// because that case returns before the length checks.
			/// </summary>
			public void CopyTo( Array array, int arrayIndex )
			{
				if( array == null )
					throw new ArgumentNullException( A.A.L( "ENG:InvalidArgument" ) );

				if( array.Rank > 1 )
					throw new ArgumentException( A.A.L( "ENG:ArgumentException_BadMultiArrayForCollection" ),
												 A.A.L( "ENG:InvalidArgument" ) );

				if( ( arrayIndex == 0 ) && ( Count == 0 ) )
					return;

				if( arrayIndex < 0 )
					throw new ArgumentOutOfRangeException( A.A.L( "ENG:InvalidArgument" ),
														   arrayIndex,
														   A.A.L( "ENG:ArgumentOutOfRange_NeedNonNegNum" ) );

				if( arrayIndex >= array.Length )
					throw new ArgumentException( A.A.L( "ENG:ArgumentException_ArrayTooSmall" ),
												 A.A.L( "ENG:ArgumentOutOfRange_NeedNonNegNum" ) );

				if( Count > ( array.Length - arrayIndex ) )
					throw new ArgumentException( A.A.L( "ENG:ArgumentException_ArrayTooSmall" ),
												 A.A.L( "ENG:InvalidArgument" ) );
			}

			/// <summary>
			/// New size is double the current length, or DefaultCapacity when the array is empty,
			/// whichever of that and the requested size is larger. Example: length 16, need 17
			/// gives 32. Length 0 gives 16. Length 4, need 20: doubling gives 8, which is less than
			/// 20, so 20 is used.
			/// </summary>
			public void EnsureCapacity( int capacity )
			{
				// rule 1
				int rule1 = Items.Length == 0 ? DefaultCapacity : Items.Length * 2;

				// rule 2
				if( rule1 >= capacity )
					SetCapacity( rule1 );
				else
					SetCapacity( capacity );
			}

			public void SetCapacity( int capacity )
			{
				if( capacity == Items.Length ) // very straitforward
					return;

				// A request for zero slots allocates DefaultCapacity slots instead of an empty
				// array. TrimToSize on an empty list therefore yields 16 slots, not 0.
				if( capacity == 0 ) // unusual situation
				{
					Items = new IBaseObject[DefaultCapacity];
					return;
				}

				IBaseObject[] newitems = new IBaseObject[capacity];
				// Only the first Count slots are copied. Callers must keep capacity >= Count,
				// which the Capacity setter enforces.
				Array.Copy( Items, newitems, Count );

				Items = newitems;
			}
		}
		#endregion // Data


		#region [BaseObjectCollList.Enumerator]
		/// <summary>
		/// The enumerator remembers Count when it is created or reset. MoveNext throws if Count
		/// differs later. Replacing an element through the indexer keeps Count the same and is not
		/// detected.
		/// </summary>
		[Serializable]
		private sealed class Enumerator : IIBaseObjectEnumerator, IEnumerator
		{
			private readonly Data _data;
			private int _count;
			private int _index;

			internal Enumerator( Data data )
			{
				_data = data;
				_count = data.Count;
				_index = -1;
			}

			public IBaseObject Current
			{
				get
				{
					if( _index < 0 ||
						_index >= _data.Count )
						throw new InvalidOperationException( A.A.L( "ENG:invalid operation; enum is not started or is already finished" ) );

					return _data.Items[_index];
				}
			}

            object IEnumerator.Current
            {
                get { return Current; }
            }

			public bool MoveNext()
			{
				if( _count != _data.Count )
					throw new InvalidOperationException( A.A.L( "ENG: Collection was modified; enumeration operation may not execute." ) );

				return ++_index < _count;
			}

			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			}
		}
		#endregion

		#region [BaseObjectCollList.ReadOnlyBaseObjectCollList]
		/// <summary>
		/// Read-only view. It shares the same Data as the source list, so changes made through the
		/// source are visible through the view. Every mutating member throws NotSupportedException.
		/// </summary>
		private sealed class ReadOnlyBaseObjectCollList : BaseObjectCollList
		{
			public ReadOnlyBaseObjectCollList( Data data )
				: base( data )
			{
			}

			#region IIBaseObjectList members

			#region IIBaseObjectCollection members

			public override int Capacity
			{
				get
				{
					return base.Capacity;
				}
				set
				{
					throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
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
					throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
				}
			}

			public override IBaseObject this[int index]
			{
				get
				{
					return base[index];
				}
				set
				{
					throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
				}
			}
			#endregion

			public override int Add( IBaseObject value )
			{
				throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
			}

			public override void AddRange( BaseObjectCollList collection )
			{
				throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
			}

			public override void AddRange( IBaseObject[] array )
			{
				throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
			}

			public override void Clear()
			{
				throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
			}

			/// <summary>
			/// base.Clone builds a separate Data, so the cloned view is still read-only but no
			/// longer follows the source list.
			/// </summary>
			public override object Clone()
			{
				return new ReadOnlyBaseObjectCollList( ( (BaseObjectCollList)base.Clone() )._data );
			}

			public override void Insert( int index, IBaseObject value )
			{
				throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
			}

			public override void RemoveAt( int index )
			{
				throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
			}

			public override void RemoveRange( int index, int count )
			{
				throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
			}

			public override void Reverse()
			{
				throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
			}

			public override void Reverse( int index, int count )
			{
				throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
			}

			public override void Sort()
			{
				throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
			}

			public override void Sort( IComparer comparer )
			{
				throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
			}

			public override void Sort( int index, int count, IComparer comparer )
			{
				throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
			}

			public override void TrimToSize()
			{
				throw new NotSupportedException( A.A.L( "ENG:This is a ReadOnly collection and cannot be modified" ) );
			}

			#endregion
		}
		#endregion

		/// <summary>
		/// Appends the first <paramref name="count"/> elements of <paramref name="array"/> to the collection.
		/// </summary>
		private void AddRangeInternal( IBaseObject[] array, int count )
		{
			if( count == 0 )
				return;

			// checkNotUnique
			if( _data.IsUnique == true )
			{
				// With IsUnique set, every incoming element is checked against the current list
				// before anything is copied, so a rejected range leaves the list unchanged.
				// Elements within the incoming range are also compared with each other.
				int len = count;
				for( int i = 0; i < len; i++ )
				{
					CheckNotUnique( array[i] );
					for( int j = 0; j < i; j++ )
						if( array[i] == null ? array[j] == null : array[i].Equals( array[j] ) )
							throw new NotSupportedException( A.A.L( "ENG:CheckNotUnique_Indexes_Not_Support" ) );
				}
			}

			// Capacity grows at most once per range. Example: Count 10, length 16, adding 10
			// elements needs 20, and doubling gives 32.
			if( _data.Count + count > _data.Items.Length )
				_data.EnsureCapacity( _data.Count + count );

			Array.Copy( array, 0, _data.Items, _data.Count, count );
			_data.Count += count;
		}

		/// <summary>
		/// Runs before the IsUnique flag is set. On a duplicate it throws, so the flag stays false
		/// and the list is left unchanged.
		/// </summary>
		private void Is_Unique()
		{
			IBaseObject[] items = _data.Items;

			// IndexOf returns the first equal position, so a result below i means an earlier
			// duplicate exists. Index 0 has nothing before it, which is why the loop stops at 1.
			// Example: for items A, B, A, checking i = 2 gives IndexOf(A) = 0, and 0 < 2 throws.
			for( int i = _data.Count - 1; i > 0; i-- )
			{
				IBaseObject value = items[i];
				if( IndexOf( value ) < i )
					throw new InvalidOperationException( A.A.L( "ENG:Check_IsUnique_Invalid_Operation" ) );
			}
		}

		private void CheckNotUnique( IBaseObject value )
		{
			if( IndexOf( value ) >= 0 )
				throw new NotSupportedException( A.A.L( "ENG:CheckNotUnique_Indexes_Not_Support" ) );
		}

		/// <summary>
		/// Used by the index setter. Writing a value back to its own slot is allowed, but an equal
		/// value found at any other slot is rejected.
		/// </summary>
		private void CheckNotUnique( IBaseObject value, int index )
		{
			int i = IndexOf( value );
			if( i >= 0 && i != index )
				throw new NotSupportedException( A.A.L( "ENG:CheckNotUnique_Indexes_Not_Support" ) );
		}

		#region IBaseObjectCollList members
		/// <summary>
		/// <see cref="CyCore.Collections.IBaseObjectList.Add"/> method.
		/// </summary>
		/// <exception cref="System.NotSupportedException">
		/// if <b>IsUnique</b> property is TRUE and entering value is already existing in collection.
		/// </exception>
		public virtual int Add( IBaseObject value )
		{
			if( _data.IsUnique == true )
				CheckNotUnique( value );

			int count = _data.Count;

			// automatically increases capacity
			if( count == _data.Items.Length )
				_data.EnsureCapacity( count + 1 );

			_data.Items[count] = value;
			// Returns the index of the new element, which is the old Count.
			return _data.Count++;
		}

		int IList.Add( object value )
		{
			return this.Add( (IBaseObject)value );
		}

		/// <summary>
		/// <see cref="CyCore.Collections.BaseObjectCollList.AddRange( BaseObjectCollList )"/> method.
		/// </summary>
		/// <remarks>
		/// Adds the elements of another collection to the end of the collection.
		/// </remarks>
		/// <exception cref="System.ArgumentNullException">
		/// <paramref name="collection"/> is a null reference.
		/// </exception>
		/// <exception cref="System.NotSupportedException">
		/// An inserted element is a null reference if the collection does not support null elements.
		/// </exception>
		/// <exception cref="System.NotSupportedException">
		/// One or more elements of <paramref name="collection"/> are NOT unique to the collection in <b>IsUnique</b> property is TRUE. 
		/// </exception>
		/// <exception cref="System.InvalidCastException">
		/// An inserted element is not of the correct type (<see cref="CyCore.Collections.IBaseObject"/> interface)
		/// .
		/// </exception>
		//------------------------------
		public virtual void AddRange( BaseObjectCollList collection )
		//------------------------------
		{
			if( collection == null )
				throw new ArgumentNullException( A.A.L( "ENG:collection parameter is a null reference" ) );

			AddRangeInternal( collection._data.Items, collection.Count );
		}

		/// <summary>
		/// <see cref="CyCore.Collections.BaseObjectCollList.AddRange( IBaseObject[] )"/> method.
		/// </summary> 
		/// <remarks>
		/// Adds the elements of an array to the end of the collection.
		/// </remarks>
		/// <exception cref="System.ArgumentNullException">
		/// <paramref name="array"/> is a null reference.
		/// </exception>
		/// <exception cref="System.NotSupportedException">
		/// An inserted element is a null reference if the collection does not support null elements.
		/// </exception>
		/// <exception cref="System.NotSupportedException">
		/// One or more elements of <paramref name="array"/> are NOT unique to the collection in <b>IsUnique</b> property is TRUE. 
		/// </exception>
		/// <exception cref="System.InvalidCastException">
		/// An inserted element is not of the correct type (<see cref="CyCore.Collections.IBaseObject"/> interface)
		/// .
		/// </exception>
		//------------------------------
		public virtual void AddRange( IBaseObject[] array )
		//------------------------------
		{
			if( array == null )
				throw new ArgumentNullException( A.A.L( "ENG:array parameter is a null reference" ) );

			AddRangeInternal( array, array.Length );
		}

			#region [BinarySearch]

		#region BinarySearch( IBaseObject value )
		/// <summary>
		/// <see cref="BinarySearch(IBaseObject)"/> method.
		/// </summary>
		/// <param name="value">The entering item to locate.</param>
		/// <exception cref="System.InvalidOperationException">
		/// <b>BinarySearch</b> default - <b>value</b> is not <see cref="System.IComparable"/>
		/// </exception>
		/// <remarks>
		/// You can use this method to perform a quick search of a collection. 
		/// This method initially examines the middle element of the array. 
		/// If the middle element of the list is equal to <paramref name="value"/>, 
		/// the list index of the element is returned. Otherwise, if 
		/// <paramref name="value"/> is greater than the middle element, 
		/// a similar search is performed with the last half of the search range; if 
		/// <paramref name="value"/> is less than the middle element, a similar search is 
		/// performed with the first half. The process is repeated until 
		/// <paramref name="value"/> is found or the search range is empty.
		/// </remarks>
		public int BinarySearch( IBaseObject value )
		{
			// For an empty list, -1 equals ~0, so it reads as "insert at 0", the same as a failed
			// search.
			if( _data.Count == 0 )
				return -1;

			int mid;
			int lo = 0;
			int hi = _data.Count - 1;

			IBaseObject[] items = _data.Items;

			// This branch only ever moves hi downward. It finds a null only when nulls are reached
			// along that path, and otherwise returns the complement of 0.
			if( value == null ) // the interface null is also suitable in IBaseObject
			{
				#region null-value search
				do
				{
					mid = ( lo + hi ) / 2;
					if( items[mid] == null )
						return mid;

					hi = mid - 1;
				} while( lo <= hi );

				return ~lo;
				#endregion
			}
			else
			{
				#region value-value search
				// The list must already be sorted in the order defined by value.CompareTo, or the
				// result is meaningless.
				do
				{
					mid = ( lo + hi ) / 2;

					int rc = value.CompareTo( items[mid] ); // compare values 
					if( rc == 0 )
						return mid;
					else if( rc < 0 )
						hi = mid - 1;
					else
						lo = mid + 1;
				} while( lo <= hi );

				// When value is not found, the complement of the insertion point is returned.
				// Example: three elements all smaller than value leave lo = 3, so the result is ~3
				// = -4.
				return ~lo;
				#endregion
			}
		}
		#endregion

		#region BinarySearch( IBaseObject value, Comparer comparer )
		/// <summary>
		/// <see cref="BinarySearch( IBaseObject value, Comparer comparer )"/> method.
		/// </summary>
		/// <param name="value">The entering item to locate.</param>
		/// <param name="comparer">The right comparer to search for.</param>
		/// <exception cref="System.ArgumentException">
		/// <b>value</b> is not of the type expected by <b>comparer</b> argument
		/// </exception>
		/// <remarks>
		/// You can use this method to perform a quick search of a collection. 
		/// This method initially examines the middle element of the array. 
		/// If the middle element of the list is equal to <paramref name="value"/>, 
		/// the list index of the element is returned. Otherwise, if 
		/// <paramref name="value"/> is greater than the middle element, 
		/// a similar search is performed with the last half of the search range; if 
		/// <paramref name="value"/> is less than the middle element, a similar search is 
		/// performed with the first half. The process is repeated until 
		/// <paramref name="value"/> is found or the search range is empty.
		/// </remarks>
		public int BinarySearch( IBaseObject value, IComparer comparer )
		{
			// Only the first Count slots are searched. Slots beyond Count hold null, left behind
			// by Clear and the removals.
			return Array.BinarySearch( _data.Items, 0, _data.Count, value, comparer );
		}
		#endregion

		#region BinarySearch( int index, int count, IBaseObject value, Comparer comparer )
		/// <summary>
		/// <see cref="BinarySearch( int position, int count, IBaseObject value, Comparer comparer )"/> method.
		/// </summary>
		/// <param name="index">The index to search by.</param>
		/// <param name="count">The search range.</param>
		/// <param name="value">The entering item to locate.</param>
		/// <param name="comparer">The right comparer to search for.</param>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b>index</b> is negative
		/// </exception>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b>count</b> is negative
		/// </exception>
		/// <exception cref="System.ArgumentException">
		/// <b>index</b> and <b>count</b> do not denote a valid range in the collection
		/// </exception>
		/// <remarks>
		/// You can use this method to perform a quick search of a collection. 
		/// This method initially examines the middle element of the array. 
		/// If the middle element of the list is equal to <paramref name="value"/>, 
		/// the list index of the element is returned. Otherwise, if 
		/// <paramref name="value"/> is greater than the middle element, 
		/// a similar search is performed with the last half of the search range; if 
		/// <paramref name="value"/> is less than the middle element, a similar search is 
		/// performed with the first half. The process is repeated until 
		/// <paramref name="value"/> is found or the search range is empty.
		/// </remarks>
		public int BinarySearch( int index, int count, IBaseObject value, IComparer comparer )
		{
			if( index < 0 )
				throw new ArgumentOutOfRangeException( A.A.L( "ENG:index parameter is less than zero" ),
													   index,
													   A.A.L( "ENG:ArgumentOutOfRange_NeedNonNegNum" ) );

			if( count < 0 )
				throw new ArgumentOutOfRangeException( A.A.L( "ENG:count parameter is less than zero" ),
													   count,
													   A.A.L( "ENG:ArgumentOutOfRange_NeedNonNegNum" ) );

			if( index + count > _data.Count )
				throw new ArgumentException( A.A.L( "ENG:invalid offset length" ) );

			return Array.BinarySearch( _data.Items, index, count, value, comparer );
		}
		#endregion

		#endregion


		#region [Clear]
		/// <summary>
		/// <see cref="IBaseObjectList.Clear()"/> method removes all elements from the collection.
		/// </summary>
		/// <remarks>
		/// <b>Count</b> is set to zero.
		/// <para></para>
		/// <b>Capacity</b> remains unchanged. 
		/// </remarks>
		public virtual void Clear()
		{
			if( _data.Count == 0 )
				return;

			// Slots are nulled so removed objects are not referenced from the unused part of the
			// array. The array length itself is kept.
			Array.Clear( _data.Items, 0, _data.Count );
			_data.Count = 0;
		}
		#endregion

		#region [Clone]
		/// <summary>
		/// <see cref="ICloneable.Clone()"/> method.
		/// </summary>
		/// <remarks>
		/// Its clones the collection, not the elements itself. Therefore, the reference to an element in the cloned collection is the same that the original one.  
		/// </remarks>
		public virtual object Clone()
		{
			// Shallow copy. The elements are shared and IsUnique is carried over, but Tag is not
			// copied.
			var bocl = new BaseObjectCollList( _data.Count );

			Array.Copy( _data.Items, 0, bocl._data.Items, 0, _data.Count );
			bocl._data.Count = this._data.Count;
			bocl._data.IsUnique = this._data.IsUnique;

			return bocl;
		}
		#endregion

		#region [ContainsValue]
		/// <summary>
		/// <see cref="IBaseObjectList.ContainsValue(IBaseObject)"/> method determines whether an element is in the collection.
		/// </summary>
		public bool Contains( IBaseObject value )
		{
			return IndexOf( value ) >= 0;
		}

		bool IList.Contains( object value )
		{
			return this.Contains( (IBaseObject)value );
		}
		#endregion

		#region [ContainsKey]
		/// <summary>
		/// <see cref="BaseObjectCollList.ContainsKey(Guid)"/> method determines whether an element is in the collection.
		/// </summary>
		public bool ContainsKey( Guid key )
		{
			return IndexOfKey( key ) >= 0;
		}
		#endregion

		#region [Copy]
		/// <summary>
		/// <see cref="BaseObjectCollList.Copy()"/> method.
		/// </summary>
		/// <remarks>
		/// Copying the collection also copies the elements itself. The references to the elements in the 
		/// cloned collection are separate from the original collection.
		/// </remarks>
		//------------------------------
		public BaseObjectCollList Copy()
		//------------------------------
		{
			// Each non-null element is cloned and null slots stay null. Neither IsUnique nor Tag
			// is carried to the copy.
			int count = _data.Count;
			var clist = new BaseObjectCollList( count );

			var items = _data.Items;
			var citems = clist._data.Items;

			for( int i = 0; i < count; i++ )
			{
				if( items[i] != null )
					citems[i] = (IBaseObject)items[i].Clone();
			}

			clist._data.Count = count;

			return clist;
		}
		#endregion

		#region CopyTo Region
		/// <summary>
		/// <see cref="BaseObjectCollList.CopyTo( IBaseObject[] )"/> method.
		/// </summary>
		/// <remarks>
		/// The elements are copied to the <b>IBaseObject</b> array, starting at the beginning of the target array.
		/// </remarks>
		/// <exception cref="System.ArgumentNullException">
		/// <b>array</b> is a null reference
		/// </exception>
		//------------------------------
		public void CopyTo( IBaseObject[] array )
		//------------------------------
		{
			this.CopyTo( array, 0 );
		}

		/// <summary>
		/// <see cref="BaseObjectCollList.CopyTo( IBaseObject[], int )"/> method.
		/// </summary>
		/// <remarks>
		/// The elements are copied to the <b>IBaseObject</b> array, starting at the specified target index.
		/// </remarks>
		/// <exception cref="System.ArgumentNullException">
		/// <b>array</b> is a null reference
		/// </exception>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b>index</b> is negative
		/// </exception>
		/// <exception cref="System.ArgumentException">
		/// The number of elements in the source collection is greater than the available space from <paramref name="arrayIndex"/> to the end
		/// of the target array
		/// </exception>
		//------------------------------
		public void CopyTo( IBaseObject[] array, int arrayIndex )
		//------------------------------
		{
			( (ICollection)this ).CopyTo( array, arrayIndex );
		}

		/// <summary>
		/// <see cref="ICollection.CopyTo( Array,int )"/> method.
		/// </summary>
		/// <remarks>
		/// The elements are copied to the <b>IBaseObject</b> array, starting at the beginning of the target array.
		/// </remarks>
		/// <exception cref="System.ArgumentNullException">
		/// <b>array</b> is a null reference
		/// </exception>
		/// <exception cref="System.ArgumentException">
		/// The <b>array</b> argument is multidimensional
		/// </exception>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b>arrayIndex</b> is negative
		/// </exception>
		/// <exception cref="System.ArgumentException">
		/// The number of elements in the source collection is greater than the available space from <paramref name="arrayIndex"/> to the end
		/// of the target array
		/// </exception>
		//------------------------------
		void ICollection.CopyTo( Array array, int arrayIndex )
		//------------------------------
		{
			_data.CopyTo( array, arrayIndex );
			Array.Copy( _data.Items, 0, array, arrayIndex, _data.Count );
		}
		#endregion

		#region [GetByKey]
		/// <summary>
		/// <see cref="BaseObjectCollList.GetByKey(object)"/> method.
		/// </summary>
		/// <remarks>
		/// This method is required due to object - oriented "read-only" indexer.
		/// </remarks>
		public IBaseObject GetByKey( Guid key )
		{
			int index = IndexOfKey( key );
			if( index >= 0 )
				return _data.Items[index];

			return null;
		}
		#endregion

		#region [GetEnumerator]
		/// <summary>
		/// <see cref="IBaseObjectCollList.GetEnumerator"/> method cs the <see cref="System.IEnumerator"/> interface for iteration in collection.
		/// </summary>
		public IIBaseObjectEnumerator GetEnumerator()
		{
			return new Enumerator( _data );
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			// The cast holds because Enumerator implements IEnumerator.
			return (IEnumerator)this.GetEnumerator();
		}
		#endregion

		#region [IndexOf]
		public int IndexOf( IBaseObject value )
		{
			int count = _data.Count;
			IBaseObject[] items = _data.Items;

			if( value == null ) // the interface null is also suitable in IBaseObject
			{
				for( int i = 0; i < count; i++ )
				{
					if( items[i] == null )
						return i;
				}
				return -1;
			}
			else
			{
				for( int i = 0; i < count; i++ )
				{
					// Uses the Equals of the searched value, not reference identity.
					if( value.Equals( items[i] ) ) // logical value equality
						return i;
				}

				return -1;
			}
		}

		int IList.IndexOf( object value )
		{
			return this.IndexOf( (IBaseObject)value );
		}
		#endregion

		#region [IndexOfKey]
		/// <summary>
		/// Returns the index of the first occurrence of a value in the collection.
		/// </summary>
		/// <remarks>
		/// The collection is searched forward, starting at the first element.
		/// </remarks>
		public int IndexOfKey( Guid key )
		{
			int count = _data.Count;
			var items = _data.Items;

			for( int i = 0; i < count; i++ )
			{
				// Null elements are skipped, so a null slot never matches any key, including an
				// all-default Guid. The first match wins when several elements share a key.
				if( items[i] != null )
				{
					if( key.Equals( items[i].ObjectGuid ) )
						return i;
				}
			}

			return -1;
		}
		#endregion

		#region [Insert]
		/// <summary>
		/// <see cref="BaseObjectCollList.Insert( int,IBaseObject )"/> method.
		/// </summary>
		/// <remarks>
		/// This method inserts an element into the collection at the specified index.
		/// </remarks>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b>index</b> is negative.
		/// </exception>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b>index</b> is greater than <b>Count</b>
		/// </exception>
		/// <exception cref="System.NotSupportedException">
		/// <b>IsUnique == TRUE</b> and <b>value</b> is already existing in collection.
		/// </exception>
		public virtual void Insert( int index, IBaseObject value )
		{
			int count = _data.Count;

			if( index < 0 )
				throw new ArgumentOutOfRangeException( A.A.L( "ENG:index parameter is less than zero" ),
													   index,
													   A.A.L( "ENG:ArgumentOutOfRange_NeedNonNegNum" ) );

			if( index > count )
				throw new ArgumentOutOfRangeException( A.A.L( "ENG:index parameter is greater than Count" ),
													   index,
													   A.A.L( "ENG:ArgumentOutOfRange_ListInsert" ) );

			// The uniqueness check comes after the index checks, so a bad index reports the index
			// error first.
			if( _data.IsUnique == true )
				CheckNotUnique( value );

			if( count == _data.Items.Length )
				_data.EnsureCapacity( count + 1 );

			// Elements from index onward shift right by one. Example: Count 5, index 2 moves 3
			// elements (2..4 to 3..5). Inserting at index == Count appends without any shift.
			if( index < count )
				Array.Copy( _data.Items, index, _data.Items, index + 1, count - index );

			_data.Items[index] = value;
			_data.Count++;
		}

		void IList.Insert( int index, object value )
		{
			this.Insert( index, (IBaseObject)value );
		}
		#endregion

		#region [ReadOnly]
		/// <summary>
		/// <see cref="BaseObjectCollList.ReadOnly(BaseObjectCollList)"/> method.
		/// </summary>
		/// <exception cref="System.ArgumentNullException">
		/// <b>collection</b> is a null reference
		/// </exception>
		public static BaseObjectCollList ReadOnly( BaseObjectCollList collection )
		{
			if( collection == null )
				throw new ArgumentNullException( A.A.L( "ENG:collection parameter is a null reference" ) );

			// The view wraps the source's Data object directly rather than a copy.
			return new ReadOnlyBaseObjectCollList( collection._data );
		}
		#endregion

		#region [Remove]
		public void Remove( IBaseObject value )
		{
			int index = IndexOf( value );
			if( index >= 0 )
				RemoveAt( index );
		}

		void IList.Remove( object value )
		{
			this.Remove( (IBaseObject)value );
		}
		#endregion

		#region [RemoveAt]
		/// <summary>
		/// <see cref="BaseObjectCollList.RemoveAt(int)"/> method.
		/// </summary>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b>index</b> is negative
		/// </exception>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b>index</b> is greater than <b>Count</b>
		/// </exception>
		/// <remarks>
		/// This method removes the element at the specified zero-based index of the collection.
		/// </remarks>
		public virtual void RemoveAt( int index )
		{
			if( index < 0 )
				throw new ArgumentOutOfRangeException( A.A.L( "ENG:index parameter is less than zero" ),
													   index,
													   A.A.L( "ENG:ArgumentOutOfRange_NeedNonNegNum" ) );

			if( index >= _data.Count )
				throw new ArgumentOutOfRangeException( A.A.L( "ENG:index parameter is greater than or equal to Count" ),
													   index,
													   A.A.L( "ENG:ArgumentOutOfRange_Index" ) );

			// Count is decremented first, so n is the index of the last old element. That slot is
			// nulled after the shift so the array does not keep a reference to the removed object.
			int n = --_data.Count; // so fast

			var items = _data.Items;
			if( index < n )
				Array.Copy( items, index + 1, items, index, n - index );

			items[n] = null;
		}
		#endregion

		#region [RemoveRange]
		/// <summary>
		///  <see cref="BaseObjectCollList.RemoveRange(int,int )"/> method.
		/// </summary> 
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b>index</b> is negative
		/// </exception>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b>count</b> is negative
		/// </exception>
		/// <exception cref="System.ArgumentException">
		/// <b>index</b> and <b>count</b> do not denote a valid range in the collection
		/// </exception>
		/// <remarks>
		/// This method removes a range of elements from the collection.
		/// </remarks>
		public virtual void RemoveRange( int index, int count )
		{
			if( index < 0 )
				throw new ArgumentOutOfRangeException( A.A.L( "ENG:index parameter is less than zero" ),
													   index,
													   A.A.L( "ENG:ArgumentOutOfRange_NeedNonNegNum" ) );

			if( count < 0 )
				throw new ArgumentOutOfRangeException( A.A.L( "ENG:count parameter is less than zero" ),
													   count,
													   A.A.L( "ENG:ArgumentOutOfRange_NeedNonNegNum" ) );

			if( index + count > _data.Count )
				throw new ArgumentException( A.A.L( "ENG:invalid offset length" ) );

			if( count == 0 )
				return;

			// Example: Count 10, index 2, count 3 gives Count 7. Elements 5..9 move to 2..6 (7 - 2
			// = 5 elements), and slots 7..9 are cleared.
			_data.Count -= count;

			var items = _data.Items;

			if( index < _data.Count )
				Array.Copy( items, index + count, items, index, _data.Count - index );

			Array.Clear( items, _data.Count, count );
		}
		#endregion

		#region [Reverse]
		/// <summary>
		/// <see cref="BaseObjectCollList.Reverse()"/> method.
		/// </summary>
		/// <remarks>
		/// This method reverses the order of the elements in the entire collection.
		/// </remarks>
		public virtual void Reverse()
		{
			if( _data.Count > 1 )
				Array.Reverse( _data.Items, 0, _data.Count );
		}
		#endregion

		#region Reverse Range
		/// <summary>
		/// <see cref="BaseObjectCollList.Reverse(int,int)"/> method.
		/// </summary> 
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b>index</b> is negative
		/// </exception>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b>count</b> is negative
		/// </exception>
		/// <exception cref="System.ArgumentException">
		/// <b>index</b> and <b>count</b> do not denote a valid range in the collection
		/// </exception>
		/// <remarks>
		/// This method reverses the order of the elements in the specified range.
		/// </remarks>
		public virtual void Reverse( int index, int count )
		{
			if( index < 0 )
				throw new ArgumentOutOfRangeException( A.A.L( "ENG:index parameter is less than zero" ),
													   index,
													   A.A.L( "ENG:ArgumentOutOfRange_NeedNonNegNum" ) );

			if( count < 0 )
				throw new ArgumentOutOfRangeException( A.A.L( "ENG:count parameter is less than zero" ),
													   count,
													   A.A.L( "ENG:ArgumentOutOfRange_NeedNonNegNum" ) );

			if( index + count > _data.Count )
				throw new ArgumentException( A.A.L( "ENG:invalid offset length" ) );

			// A range of 0 or 1 elements is already in order, so nothing is done.
			if( count > 1 && _data.Count > 1 )
				Array.Reverse( _data.Items, index, count );
		}
		#endregion

		#region [Sort]
		/// <summary>
		/// <see cref="BaseObjectCollList.Sort"/> method.
		/// </summary>
		/// <remarks>
		/// This method sorts elements in the entire collection using the <b>IComparable</b> interface 
		/// implementation of each element of collection.
		/// </remarks>
		//------------------------------
		public virtual void Sort()
		//------------------------------
		{
			// Only the first Count slots are sorted, so the unused null slots beyond Count never
			// move into the list.
			if( _data.Count > 1 )
				Array.Sort( _data.Items, 0, _data.Count );
		}

		/// <summary>
		/// <see cref="BaseObjectCollList.Sort( IComparer )"/> method.
		/// </summary>
		/// <remarks>
		/// This method sorts elements in the entire collection using the specified <b>Comparer</b> interface.
		/// </remarks>
		//------------------------------
		public virtual void Sort( IComparer comparer )
		//------------------------------
		{
			if( _data.Count > 1 )
				Array.Sort( _data.Items, 0, _data.Count, comparer );
		}

		#region Sort Range
		/// <summary>
		/// <see cref="BaseObjectCollList.Sort( int,int,IComparer )"/> method.
		/// </summary> 
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b>index</b> is negative
		/// </exception>
		/// <exception cref="System.ArgumentOutOfRangeException">
		/// <b>count</b> is negative
		/// </exception>
		/// <exception cref="System.ArgumentException">
		/// <b>index</b> and <b>count</b> do not denote a valid range in the collection
		/// </exception>
		/// <remarks>
		/// This method sorts the elements in a range of elements in the collection using the specified <b>Comparer</b> interface.
		/// </remarks>
		//------------------------------
		public virtual void Sort( int index, int count, IComparer comparer )
		//------------------------------
		{
			if( index < 0 )
				throw new ArgumentOutOfRangeException( A.A.L( "ENG:index parameter is less than zero" ),
													   index,
													   A.A.L( "ENG:ArgumentOutOfRange_NeedNonNegNum" ) );

			if( count < 0 )
				throw new ArgumentOutOfRangeException( A.A.L( "ENG:count parameter is less than zero" ),
													   count,
													   A.A.L( "ENG:ArgumentOutOfRange_NeedNonNegNum" ) );

			if( index + count > _data.Count )
				throw new ArgumentException( A.A.L( "ENG:invalid offset length" ) );

			if( count > 1 && _data.Count > 1 )
				Array.Sort( _data.Items, index, count, comparer );
		}
		#endregion

		#endregion

		#region [ToArray]
		/// <summary>
		/// <see cref="BaseObjectCollList.ToArray"/> method.
		/// </summary>
		/// <remarks>
		/// <b>ToArray</b> always creates new <b>IBaseObject</b> Array instance.
		/// </remarks>
		public IBaseObject[] ToArray()
		{
			var array = new IBaseObject[_data.Count];
			Array.Copy( _data.Items, array, _data.Count );
			return array;
		}
		#endregion

		#region [TrimToSize]
		/// <summary>
		/// <see cref="BaseObjectCollList.TrimToSize"/> method.
		/// </summary>
		/// <remarks>
		/// This method reduces the capacity of the collection to a certain number used for optimization of the memory. 
		/// The actual used memory either not changed or reduced.
		/// </remarks>
		public virtual void TrimToSize()
		{
			_data.SetCapacity( _data.Count );
		}
		#endregion

		#endregion // IBaseObjectCollList members

        /// <summary>
        /// Removes all elements of the given type, optionally including elements of derived types.
        /// </summary>
        /// <param name="type"></param>
        /// <param name="includeDerivedObjects"></param>
        public void RemoveByType( Type type, bool includeDerivedObjects )
        {
            // Removal is done in two passes: matches are gathered first and removed afterwards.
            // Removing inside the index loop would shift later elements down and skip the element
            // that moves into the freed slot.
            if( _data.Count < 1 )
                return;

            var blToBeDeleted = new BaseObjectCollList();

            // Only elements whose exact runtime type is type are matched. When
            // includeDerivedObjects is true, subclasses of type also match. IsSubclassOf returns
            // false when type is an interface, so an interface type matches only through exact
            // equality.
            // An object that occurs several times is collected once for each occurrence, so every
            // occurrence is removed.
            for( var i=0; i<_data.Count; i++ )
            {
                var IBo = this[i];
                if( IBo != null )
                {
                    var IBo_type = IBo.GetType();
                    if( IBo_type != null )
                    {
                        if( IBo_type == type || ( includeDerivedObjects && IBo_type.IsSubclassOf( type ) ) )
                            blToBeDeleted.Add( IBo );
                    }
                }
            }

            foreach( var blTbd in blToBeDeleted )
            {
                // Remove goes through IndexOf, which compares with Equals. Each call deletes the
                // first equal element, so it can hit an equal but different instance earlier in
                // the list.
                Remove( blTbd );
            }
        }

		[NotObfuscate]
		private readonly Data _data;
		private object tag;
	}
}
