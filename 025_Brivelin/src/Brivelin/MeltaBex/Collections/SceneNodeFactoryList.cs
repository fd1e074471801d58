using System;
using System.Collections;

using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;

namespace Brivelin.MeltaBex.Collections
{
	/// <summary>
	/// An SceneNodeFactory collection that support any list for CyFlex.
	/// </summary>
	[Serializable]
	public class SceneNodeFactoryList :
		ISceneNodeFactoryList, IList
	{
		[NineRays.Obfuscator.NotObfuscate]
		private readonly Data _data;

		/// <summary>
		/// Used only by the read-only wrapper so that both share one Data instance.
		/// </summary>
		private SceneNodeFactoryList( Data data )
		{
			_data = data;
		}

		public SceneNodeFactoryList()
		{
			_data = new Data();
			// Matches Data.DEFAULT_CAPACITY; the two values are maintained separately.
			_data.Items = new ISceneNodeFactory[16];
		}

		public SceneNodeFactoryList(int capacity)
		{
			// A capacity of zero is allowed; the first Add then grows to DEFAULT_CAPACITY.
			if ( capacity < 0 )
			{
				throw new BaseArgumentOutOfRangeException( "capacity", capacity, CyVisusR.String_PositiveParam_WasNegative );
			}
			_data = new Data();
			_data.Items = new ISceneNodeFactory[capacity];
		}

		public SceneNodeFactoryList(SceneNodeFactoryList collection)
		{
			if ( collection == null )
			{
				throw new BaseArgumentNullException( "collection" );
			}

			_data = new Data();
			_data.Items = new ISceneNodeFactory[collection.Count];
			// Passes the source's Count so that only used slots are copied, not its spare
			// capacity. The new list starts with IsUnique false.
			AddRange( collection._data.Items, collection.Count );
		}

		public SceneNodeFactoryList(ISceneNodeFactory[] array)
		{
			if ( array == null )
			{
				throw new BaseArgumentNullException( "array" );
			}

			_data = new Data();
			_data.Items = new ISceneNodeFactory[array.Length];
			AddRange( array, array.Length);
		}

		/// <summary>
		/// Gets or sets the number of elements that the SceneNodeFactoryList can contain.
		/// </summary>
		/// <value>The capacity.</value>
		public virtual int Capacity
		{
			get
			{
				return _data.Items.Length;
			}
			set
			{
				// Shrinking below Count is refused so that no stored element is dropped.
				if ( value < _data.Count )
				{
					throw new BaseArgumentOutOfRangeException( "Capacity", value, CyVisusR.String_Capacity_Small);
				}
				_data.SetCapacity(value);
			}
		}

		/// <summary>
		/// Gets the number of elements actually contained in the SceneNodeFactoryList.
		/// </summary>
		/// <value>The count.</value>
		public int Count
		{
			get
			{
				return _data.Count;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the SceneNodeFactoryList has a fixed size.
		/// </summary>
		/// <value><c>true</c> if this instance is fixed size; otherwise, <c>false</c>.</value>
		public virtual bool IsFixedSize
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether the SceneNodeFactoryList is read-only.
		/// </summary>
		/// <value><c>true</c> if this instance is read only; otherwise, <c>false</c>.</value>
		public virtual bool IsReadOnly
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether access to the SceneNodeFactoryList is synchronized (thread-safe).
		/// </summary>
		/// <value>
		/// 	<c>true</c> if this instance is synchronized; otherwise, <c>false</c>.
		/// </value>
		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the SceneNodeFactoryList
		/// must be unique.
		/// </summary>
		/// <value><c>true</c> if this instance is unique; otherwise, <c>false</c>.</value>
		public virtual bool IsUnique
		{
			get
			{
				return _data.IsUnique;
			}
			set
			{
				// Setting the flag to its current value does nothing. Turning it on validates the
				// existing contents first, so a failed check leaves IsUnique false. Turning it off
				// is never checked.
				if ( value == _data.IsUnique )
				{
					return;
				}
				if ( value )
				{
					CheckUnique();
				}
				_data.IsUnique = value;
			}
		}

		/// <summary>
		/// Gets or sets the SceneNodeFactory at the specified index.
		/// </summary>
		public virtual ISceneNodeFactory this[int index]
		{
			get
			{
				if ( index < 0 )
				{
					throw new BaseArgumentOutOfRangeException( "index", index, CyVisusR.String_Index_Negative );
				}
				if ( index >= _data.Count )
				{
					throw new BaseArgumentOutOfRangeException( "index", index, CyVisusR.String_Index_Big );
				}
				return _data.Items[index];
			}
			set
			{
				if ( index < 0 )
				{
					throw new BaseArgumentOutOfRangeException( "index", index, CyVisusR.String_Index_Negative );
				}
				if ( index >= _data.Count )
				{
					throw new BaseArgumentOutOfRangeException( "index", index, CyVisusR.String_Index_Big );
				}
				// The uniqueness check runs after the bounds checks, so an out-of-range index
				// reports the index error even when the value is a duplicate.
				if ( _data.IsUnique )
				{
					CheckUnique( value, index );
				}
				_data.Items[index] = value;
			}
		}

		/// <summary>
		/// Gets the <see cref="Object"/> with the specified index.
		/// </summary>
		object IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				// The cast throws InvalidCastException for objects that do not implement
				// ISceneNodeFactory. A null reference passes through unchanged.
				this[index] = (ISceneNodeFactory)value;
			}
		}

		/// <summary>
		/// Gets an object that can be used to synchronize access to the SceneNodeFactoryList.
		/// </summary>
		/// <value>The sync root.</value>
		public object SyncRoot
		{
			get
			{
				// Locking on SyncRoot locks the shared Data, so it also covers read-only wrappers
				// built over this list.
				return _data;
			}
		}

		/// <summary>
		/// Adds the specified value to the end of the SceneNodeFactoryList.
		/// </summary>
		/// <param name="value">The Object to be added to the end of the SceneNodeFactoryList.</param>
		/// <returns>The list index at which the value has been added.</returns>
		/// <remarks>
		///   <para>The capacity of the SceneNodeFactoryList is increased, if necessary.</para>
		/// </remarks>
		public virtual int Add(ISceneNodeFactory value)
		{
			if ( _data.IsUnique )
			{
				CheckUnique( value );
			}
			int i = _data.Count;
			// Storage grows only when the array is exactly full, so Count never exceeds
			// Items.Length.
			if ( i == _data.Items.Length )
			{
				_data.EnsureCapacity( i + 1 );
			}
			_data.Items[i] = value;

			// The post-increment returns the index the value was written to, then grows Count.
			return _data.Count++;
		}

		int IList.Add(object value)
		{
			return Add( (ISceneNodeFactory)value );
		}

		/// <summary>
		/// Adds the elements of the specified SceneNodeFactoryList to the end of the SceneNodeFactoryList.
		/// </summary>
		/// <param name="collection">The SceneNodeFactoryList whose elements should be added to the end of the SceneNodeFactoryList.</param>
		/// <remarks>
		///   <para>The capacity of the SceneNodeFactoryList is increased, if necessary.</para>
		/// </remarks>
		public virtual void AddRange(SceneNodeFactoryList collection)
		{
			if ( collection == null )
			{
				throw new BaseArgumentNullException( "collection" );
			}

			AddRange( collection._data.Items, collection.Count );
		}

		/// <summary>
		/// Adds the elements of the specified SceneNodeFactory array to the end of the SceneNodeFactoryList.
		/// </summary>
		/// <param name="array">The SceneNodeFactory array whose elements should be added to the end of the SceneNodeFactoryList.</param>
		/// <remarks>
		///   <para>The capacity of the SceneNodeFactoryList is increased, if necessary.</para>
		/// </remarks>
		public virtual void AddRange(ISceneNodeFactory[] array)
		{
			if ( array == null )
			{
				throw new BaseArgumentNullException( "array" );
			}

			AddRange( array, array.Length);
		}

		/// <summary>
		/// Searches the SceneNodeFactoryList for a given element using a binary search algorithm.
		/// </summary>
		/// <param name="value">The Object to locate. The value can be null.</param>
		/// <param name="comparer">The IComparer implementation to use when comparing elements, or null to use IComparable implementation of each element.</param>
		/// <returns>The index of the specified value in the specified SceneNodeFactoryList, if value is found; otherwise, a negative number.</returns>
		/// <remarks>This method uses the <see cref="Array.BinarySearch(Array,Int32,Int32,Object,IComparer)"/> method.</remarks>
		public int BinarySearch(ISceneNodeFactory value, IComparer comparer)
		{
			// Binary search assumes the range is already sorted with the same comparer. Only the
			// first Count slots are searched, so spare capacity never takes part.
			return Array.BinarySearch( _data.Items, 0, _data.Count, value, comparer );
		}

		/// <summary>
		/// Searches a section of the SceneNodeFactoryList for a given element using a binary search algorithm.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to search.</param>
		/// <param name="count">The length of the range to search.</param>
		/// <param name="value">The Object to locate. The value can be null.</param>
		/// <param name="comparer">The IComparer implementation to use when comparing elements. -or- null to use the IComparable implementation of each SceneNodeFactoryList.</param>
		/// <returns>The index of the specified value in the specified SceneNodeFactoryList, if value is found; otherwise, a negative number.</returns>
		/// <exception cref="ArgumentOutOfRangeException">index or count is negative.</exception>
		/// <exception cref="ArgumentException"> index and count do not specify a valid range in the SceneNodeFactoryList. </exception>
		/// <remarks>This method uses the <see cref="Array.BinarySearch(Array,Int32,Int32,Object,IComparer)"/> method.</remarks>
		public int BinarySearch(int index, int count, ISceneNodeFactory value, IComparer comparer)
		{
			if ( index < 0 )
			{
				throw new BaseArgumentOutOfRangeException( "index", index, CyVisusR.String_PositiveParam_WasNegative );
			}
			if ( count < 0 )
			{
				throw new BaseArgumentOutOfRangeException( "count", count, CyVisusR.String_PositiveParam_WasNegative );
			}
			// index + count may equal Count, which allows an empty range at the end.
			if ( index + count > _data.Count )
			{
				throw new ArgumentException( CyVisusR.String_BadCount );
			}
			return Array.BinarySearch( _data.Items, index, count, value, comparer );
		}

		/// <summary>
		/// Removes all elements from the SceneNodeFactoryList.
		/// </summary>
		/// <remarks>
		///   <para>The <see cref="SceneNodeFactoryList.Capacity"/> is not changed. To
		/// reset the capacity of the SceneNodeFactoryList, use <see cref="SceneNodeFactoryList.TrimToSize"/> or the
		/// <see cref="SceneNodeFactoryList.Capacity"/> property.</para>
		/// </remarks>
		public virtual void Clear()
		{
			if ( _data.Count == 0 )
			{
				return;
			}
			// Cleared slots drop their references. Only the used part is cleared, since the slots
			// beyond Count are already null.
			Array.Clear( _data.Items, 0, _data.Count);
			_data.Count = 0;
		}

		/// <summary>
		/// Creates a shallow copy of the SceneNodeFactoryList.
		/// </summary>
		/// <returns>The cloned object.</returns>
		/// <remarks>The capacity of the clone equals the number of elements of the original SceneNodeFactoryList.</remarks>
		public virtual object Clone()
		{
			// The clone is sized to Count, so its Capacity equals the original's Count. A zero
			// count gives a zero-length array that grows to 16 on the first Add.
			var clone = new SceneNodeFactoryList( _data.Count );

			Array.Copy( _data.Items, 0, clone._data.Items, 0, _data.Count );
			clone._data.Count = _data.Count;
			// The uniqueness flag is copied directly rather than through the property, which skips
			// the check; the copied contents already passed it in the original.
			clone._data.IsUnique = _data.IsUnique;

			return clone;
		}

		/// <summary>
		/// Determines whether a value is in the SceneNodeFactoryList.
		/// </summary>
		/// <param name="value">The Object to locate in the SceneNodeFactoryList.</param>
		/// <returns>true if item is found in the SceneNodeFactoryList; otherwise, false.</returns>
		public bool Contains(ISceneNodeFactory value)
		{
			return IndexOf( value ) >= 0;
		}

		bool IList.Contains(object value)
		{
			return Contains( (ISceneNodeFactory)value );
		}

		/// <summary>
		/// Copies the whole SceneNodeFactoryList to a one-dimensional array.
		/// </summary>
		/// <param name="array">The one-dimensional array that is the destination of the elements copied from SceneNodeFactoryList. The array must have zero-based indexing.</param>
		/// <remarks>This method uses the <see cref="Array.Copy"/> method to copy the elements.</remarks>
		public void CopyTo(ISceneNodeFactory[] array)
		{
			((ICollection)this).CopyTo( array, 0 );
		}

		/// <summary>
		///   <para>Copies the SceneNodeFactoryList or a range of it to a one-dimensional array.</para>
		/// </summary>
		/// <param name="array">The one-dimensional array that is the destination of the elements copied from SceneNodeFactoryList. The array must have zero-based indexing.</param>
		/// <param name="arrayIndex">The zero-based index in array at which copying begins. </param>
		/// <remarks>This method uses the <see cref="Array.Copy"/> method to copy the elements.</remarks>
		public void CopyTo(ISceneNodeFactory[] array, int arrayIndex)
		{
			((ICollection)this).CopyTo( array, arrayIndex );
		}

		void ICollection.CopyTo(Array array, int arrayIndex)
		{
			// Validation runs before the copy, so an unsuitable destination throws without any
			// partial write.
			_data.CanCopyTo( array, arrayIndex );
			Array.Copy( _data.Items, 0, array, arrayIndex, _data.Count);
		}

		/// <summary>
		/// Returns an enumerator that can iterate through the SceneNodeFactoryList.
		/// </summary>
		/// <returns>A <see cref="ISceneNodeFactoryEnumerator"/> for the entire SceneNodeFactoryList.</returns>
		public ISceneNodeFactoryEnumerator GetEnumerator()
		{
			return new Enumerator( _data );
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return (IEnumerator)GetEnumerator();
		}

		/// <summary>
		/// Searches the SceneNodeFactoryList for a specified Object and returns the zero-based index
		/// of its first occurrence.
		/// </summary>
		/// <param name="value">The Object to locate in the SceneNodeFactoryList. The value can be null.</param>
		/// <returns>The zero-based index of the first occurrence of value within the SceneNodeFactoryList, if found; otherwise, -1.</returns>
		public int IndexOf(ISceneNodeFactory value)
		{
			int count = _data.Count;
			ISceneNodeFactory[] items = _data.Items;
			// Null is matched by a separate loop, and other values are compared by reference with
			// ==, not with Equals.
			if ( value == null )
			{
				for ( int i = 0; i < count; i++ )
				{
					if ( items[i] == null )
					{
						return i;
					}
				}
				return -1;
			}

			for ( int i = 0; i < count; i++ )
			{
				if ( (ISceneNodeFactory)value == items[i] )
				{
					return i;
				}
			}
			return -1;
		}

		int IList.IndexOf(object value)
		{
			return IndexOf( (ISceneNodeFactory)value );
		}

		/// <summary>
		/// Inserts an element into the SceneNodeFactoryList at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index at which value should be inserted.</param>
		/// <param name="value">The Object to insert. The value can be null.</param>
		///
		/// <remarks>
		///   <para>If count is already equal to capacity the capacity of the SceneNodeFactoryList
		/// is increased by automatically reallocating the internal array before
		/// copying the old elements..</para>
		/// </remarks>
		public virtual void Insert(int index, ISceneNodeFactory value)
		{
			int count = _data.Count;

			if ( index < 0 )
			{
				throw new BaseArgumentOutOfRangeException( "index", index, CyVisusR.String_PositiveParam_WasNegative );
			}
			// index equal to Count is allowed and appends at the end.
			if ( index > count )
			{
				throw new BaseArgumentOutOfRangeException( "index", index, CyVisusR.String_Index_Big );
			}

			if ( _data.IsUnique )
			{
				CheckUnique( value );
			}

			// Capacity is ensured before shifting, so the shift always has a free slot at position
			// Count.
			if ( count == _data.Items.Length )
			{
				_data.EnsureCapacity( count + 1 );
			}
			if ( index < count )
			{
				// Shifts the tail right by one. Array.Copy handles the overlap between source and
				// destination correctly.
				Array.Copy( _data.Items, index, _data.Items, index + 1, count - index );
			}
			_data.Items[index] = value;
			_data.Count ++;
		}

		void IList.Insert(int index, object value)
		{
			Insert( index, (ISceneNodeFactory)value );
		}

		/// <summary>
		/// Returns a read-only SceneNodeFactoryList wrapper.
		/// </summary>
		/// <param name="collection">The SceneNodeFactoryList to wrap.</param>
		/// <returns>A read-only SceneNodeFactoryList wrapper sharing the elements of the given list.</returns>
		public static SceneNodeFactoryList ReadOnly(SceneNodeFactoryList collection)
		{
			if ( collection == null )
			{
				throw new BaseArgumentNullException( "collection" );
			}

			// The wrapper receives the same Data object rather than a copy.
			return new ReadOnlySceneNodeFactoryList( collection._data );
		}

		/// <summary>
		/// Removes the first occurrence of the specified value from the SceneNodeFactoryList.
		/// </summary>
		/// <param name="value">The Object to remove from the SceneNodeFactoryList.</param>
		/// <remarks>
		/// 	<para>The element to remove (if present) is identified by calling
		/// the <see cref="IndexOf"/> method.</para>
		/// 	<para>If the element to remove is found into the list and if the SceneNodeFactoryList
		/// is not read-only, the method erases it, displaces all the elements after that
		/// element (if any) by one position to the left and subtracts one to the count of
		/// elements contained in the list.</para>
		/// </remarks>
		public void Remove(ISceneNodeFactory value)
		{
			int index = IndexOf( value );
			if ( index >= 0 )
			{
				RemoveAt( index );
			}
		}

		void IList.Remove(object value)
		{
			Remove( (ISceneNodeFactory)value );
		}

		/// <summary>
		/// Removes the element at the specified index of the SceneNodeFactoryList.
		/// </summary>
		/// <param name="index">The zero-based index of the element to remove.</param>
		/// <remarks><para>The element to remove is identified by the index passed
		/// as parameter.</para>
		///   <para>If the index is valid and if the SceneNodeFactoryList
		/// is not read-only, the method erases it.</para>
		/// </remarks>
		public virtual void RemoveAt(int index)
		{
			if ( index < 0 )
			{
				throw new BaseArgumentOutOfRangeException( "index", index, CyVisusR.String_PositiveParam_WasNegative );
			}
			if ( index >= _data.Count )
			{
				throw new BaseArgumentOutOfRangeException( "index", index, CyVisusR.String_BadIndex );
			}

			int new_count;
			ISceneNodeFactory[] items;

			// Count is decremented first so that new_count is the index of the slot freed at the
			// end.
			new_count = --_data.Count;
			items = _data.Items;
			if ( index < new_count )
			{
				Array.Copy( items, index + 1, items, index, new_count - index );
			}
			// Clears the vacated last slot so the array keeps no reference beyond Count.
			items[new_count] = null;
		}

		/// <summary>
		/// Removes a range of elements from the SceneNodeFactoryList.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range of elements to remove.</param>
		/// <param name="count">The number of elements to remove.</param>
		/// <remarks>
		///   <para>If the range of elements to remove are found into the list
		/// and if the SceneNodeFactoryList is not read-only, the method erases them,
		/// displaces all the elements after that range (if any) by <c>count</c>
		/// positions to the left and subtracts <c>count</c> to the count
		/// of elements contained in the list.</para>
		///   <para>The capacity of the SceneNodeFactoryList is not changed. To
		/// reset the capacity of the SceneNodeFactoryList, use <see cref="SceneNodeFactoryList.TrimToSize"/> or the
		/// <see cref="SceneNodeFactoryList.Capacity"/> property.</para>
		/// </remarks>
		public virtual void RemoveRange(int index, int count)
		{
			if ( index < 0 )
			{
				throw new BaseArgumentOutOfRangeException( "index", index, CyVisusR.String_PositiveParam_WasNegative );
			}
			if ( count < 0 )
			{
				throw new BaseArgumentOutOfRangeException( "count", count, CyVisusR.String_PositiveParam_WasNegative );
			}
			// As in BinarySearch, a range ending exactly at Count is allowed.
			if ( index + count > _data.Count )
			{
				throw new ArgumentException( CyVisusR.String_BadCount );
			}

			if ( count == 0 )
			{
				return;
			}
			// After Count is reduced, the elements from index + count onward are moved left, and
			// the count slots freed at the end are cleared.
			_data.Count -= count;
			if ( index < _data.Count )
			{
				Array.Copy( _data.Items, index + count, _data.Items, index, _data.Count - index );
			}
			Array.Clear( _data.Items, _data.Count, count );
		}

		/// <summary>
		/// Reverses the order of the elements in the SceneNodeFactoryList.
		/// </summary>
		public virtual void Reverse()
		{
			if ( _data.Count > 1 )
			{
				Array.Reverse( _data.Items, 0, _data.Count );
			}
		}

		/// <summary>
		/// Reverses the order of the elements in a range of the SceneNodeFactoryList.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to reverse.</param>
		/// <param name="count">The number of elements in the range to reverse.</param>
		public virtual void Reverse(int index, int count)
		{
			if ( index < 0 )
			{
				throw new BaseArgumentOutOfRangeException( "index", index, CyVisusR.String_PositiveParam_WasNegative );
			}
			if ( count < 0 )
			{
				throw new BaseArgumentOutOfRangeException( "count", count, CyVisusR.String_PositiveParam_WasNegative );
			}
			if ( index + count > _data.Count )
			{
				throw new ArgumentException( CyVisusR.String_BadCount );
			}

			// Ranges of 0 or 1 element are left untouched because reversing them changes nothing.
			if ( count > 1 && _data.Count > 1 )
			{
				Array.Reverse( _data.Items, index, count );
			}
		}

		/// <summary>
		/// Sorts the elements in the SceneNodeFactoryList.
		/// </summary>
		/// <remarks>
		///   <para>Sorting is done by using the default comparer of the elements.</para>
		/// </remarks>
		public virtual void Sort()
		{
			if ( _data.Count > 1 )
			{
				// The default comparer needs each element to implement IComparable; otherwise
				// Array.Sort throws InvalidOperationException.
				Array.Sort( _data.Items, 0, _data.Count );
			}
		}

		/// <summary>
		/// Sorts the elements in the SceneNodeFactoryList using the specified IComparer.
		/// </summary>
		/// <param name="comparer">The IComparer implementation to use when comparing elements, or a null reference (Nothing in Visual Basic)     to use the IComparable implementation of each element.</param>
		public virtual void Sort(IComparer comparer)
		{
			if ( _data.Count > 1 )
			{
				Array.Sort( _data.Items, 0, _data.Count, comparer );
			}
		}

		/// <summary>
		/// Sorts the elements in a section of the SceneNodeFactoryList, using the specified IComparer.
		/// </summary>
		/// <param name="index">The zero-based starting index of the SceneNodeFactoryList to sort.</param>
		/// <param name="count">The length of the range to sort.</param>
		/// <param name="comparer">The IComparer implementation to use when comparing elements, or a null reference (Nothing in Visual Basic)     to use the IComparable implementation of each element.</param>
		/// <exception cref=" ArgumentOutOfRangeException">index is less than zero. -or- count is less than zero.</exception>
		/// <exception cref="ArgumentException">index and count do not specify a valid range in the SceneNodeFactoryList.</exception>
		public virtual void Sort(int index, int count, IComparer comparer)
		{
			if ( index < 0 )
			{
				throw new BaseArgumentOutOfRangeException( "index", index, CyVisusR.String_PositiveParam_WasNegative );
			}
			if ( count < 0 )
			{
				throw new BaseArgumentOutOfRangeException( "count", count, CyVisusR.String_PositiveParam_WasNegative );
			}
			if ( index + count > _data.Count )
			{
				throw new ArgumentException( CyVisusR.String_BadCount );
			}

			if ( count > 1 && _data.Count > 1 )
			{
				Array.Sort( _data.Items, index, count, comparer );
			}
		}

		/// <summary>
		/// Copies the elements of the SceneNodeFactoryList to a new ISceneNodeFactory array.
		/// </summary>
		/// <returns>A ISceneNodeFactory array containing copies of the elements of the SceneNodeFactoryList.</returns>
		public ISceneNodeFactory[] ToArray()
		{
			// The result is sized to Count, so spare capacity is never included.
			var array = (ISceneNodeFactory[])Array.CreateInstance( typeof(ISceneNodeFactory), _data.Count );
			Array.Copy( _data.Items, array, _data.Count );
			return array;
		}

		/// <summary>
		/// Sets the capacity to the actual number of elements.
		/// </summary>
		/// <remarks>
		///   <para>This method can be used to minimize a collection's memory overhead
		/// if no new elements will be added to the collection. The cost of reallocating
		/// and copying a large SceneNodeFactoryList can be considerable, however, so the
		/// <see cref="TrimToSize"/> method should be used sparingly.</para>
		///   <para>To completely clear a SceneNodeFactoryList and release all memory referenced
		/// by the SceneNodeFactoryList, execute the following statements :</para>
		///   <code>list.Clear();
		/// list.TrimToSize();</code>
		/// </remarks>
		public virtual void TrimToSize()
		{
			// On an empty list this resets to DEFAULT_CAPACITY, not to zero, because of how
			// SetCapacity handles zero.
			_data.SetCapacity( _data.Count );
		}

		/// <summary>
		/// num is the number of leading entries taken from array, which lets callers pass another
		/// list's backing array with its Count rather than its full length.
		/// </summary>
		private void AddRange(ISceneNodeFactory[] array, int num)
		{
			if ( num == 0 )
			{
				return;
			}

			// The loop walks the first num entries of the array and compares each
			// value against items already stored and against the entries before it. A throw here
			// happens before any copy, so the list is left unchanged.
			if ( _data.IsUnique )
			{
				for ( int i = 0; i < num; i++ )
				{
					CheckUnique( array[i] );
					for ( int j = 0; j < i; j++ )
					{
						if ( array[i] == array[j] )
						{
							throw new NotSupportedException( CyVisusR.String_List_IsUnique );
						}
					}
				}
			}
			// Capacity is grown once for the whole range instead of once per element.
			if ( _data.Count + num > _data.Items.Length )
			{
				_data.EnsureCapacity( _data.Count + num );
			}
			// Copying before raising Count keeps the added slots out of view until they hold their
			// values.
			Array.Copy( array, 0, _data.Items, _data.Count, num );
			_data.Count += num;
		}

		/// <summary>
		/// Scans from the last element down to index 1. IndexOf returns the first occurrence, so a
		/// result below i means an earlier duplicate exists. Index 0 has nothing before it and is
		/// skipped. Two null entries also count as duplicates.
		/// </summary>
		private void CheckUnique()
		{
			ISceneNodeFactory[] array = _data.Items;
			for ( int i = _data.Count - 1; i > 0; i-- )
			{
				if ( IndexOf( array[i] ) < i )
				{
					throw new InvalidOperationException( CyVisusR.String_List_IsNot_Unique );
				}
			}
		}

		/// <summary>
		/// Any existing occurrence throws, null included. This runs before the list is modified, so
		/// a rejected value leaves the list unchanged.
		/// </summary>
		private void CheckUnique(ISceneNodeFactory value)
		{
			if ( IndexOf( value ) >= 0 )
			{
				throw new NotSupportedException( CyVisusR.String_List_IsUnique );
			}
		}

		/// <summary>
		/// Used when replacing an element: finding the value at the slot being overwritten is
		/// allowed, so assigning an element to its own position does not throw.
		/// </summary>
		private void CheckUnique(ISceneNodeFactory value, int index)
		{
			int ind = IndexOf( value );
			if ( ind >= 0 && ind != index )
			{
				throw new NotSupportedException( CyVisusR.String_List_IsUnique );
			}
		}

		/// <summary>
		/// Holds the shared state: Items is the backing array, Count is the number of slots in use
		/// from index 0, and IsUnique is the duplicate rule. Slots at Count and beyond are kept
		/// null by the removal methods.
		/// </summary>
		[Serializable]
		[NineRays.Obfuscator.NotObfuscate]
		private sealed class Data
		{
			[NineRays.Obfuscator.NotObfuscate]
			public const int DEFAULT_CAPACITY = 16;

			[NineRays.Obfuscator.NotObfuscate]
			public ISceneNodeFactory[] Items;

			[NineRays.Obfuscator.NotObfuscate]
			public int Count;

			[NineRays.Obfuscator.NotObfuscate]
			public bool IsUnique;

			public Data()
			{
			}

			public void CanCopyTo(Array array, int index)
			{
				if ( array == null )
				{
					throw new BaseArgumentNullException( "array" );
				}
				if ( array.Rank > 1 )
				{
					throw new ArgumentException( CyVisusR.String_MultiDimNotSup, "array" );
				}
				// An empty list copies to index 0 of any single-dimension array, even an empty
				// one. The bound checks below would otherwise reject a zero-length array.
				if ( index == 0 && Count == 0 )
				{
					return;
				}
				if ( index < 0 )
				{
					throw new BaseArgumentOutOfRangeException( "index", index, CyVisusR.String_PositiveParam_WasNegative );
				}
				if ( index >= array.Length )
				{
					throw new ArgumentException( CyVisusR.String_ArrayOutOfBound, "index" );
				}
				// The destination must have room for every element from index onward. For example,
				// Count 3 at index 2 needs a length of at least 5.
				if ( Count > array.Length - index )
				{
					throw new ArgumentException( CyVisusR.String_ArrayOutOfBound, "array" );
				}
			}

			/// <summary>
			/// Growth doubles the current length, or starts at DEFAULT_CAPACITY when the array is
			/// empty, and never goes below min. For example, a length of 16 with min 17 gives 32,
			/// and a length of 4 with min 20 gives 20.
			/// </summary>
			public void EnsureCapacity(int min)
			{
				int num = (Items.Length == 0) ? DEFAULT_CAPACITY : Items.Length * 2;
				if ( num < min )
				{
					num = min;
				}
				SetCapacity( num );
			}

			/// <summary>
			/// Zero never produces an empty array: it allocates DEFAULT_CAPACITY slots instead, so
			/// TrimToSize on an empty list leaves 16 slots rather than none. Any other differing
			/// value copies the first Count items into a fresh array of exactly that size.
			/// </summary>
			public void SetCapacity(int value)
			{
				if ( value == Items.Length )
				{
					return;
				}

				if ( value == 0 )
				{
					Items = new ISceneNodeFactory[DEFAULT_CAPACITY];
				}
				else
				{
					var ca_items = new ISceneNodeFactory[value];

					Array.Copy( Items, ca_items, Count );
					Items = ca_items;
				}
			}
		}

		/// <summary>
		/// Walks the shared Data directly, so it sees the same items as the list and as any
		/// read-only wrapper over that Data.
		/// </summary>
		[Serializable]
		private sealed class Enumerator :
			ISceneNodeFactoryEnumerator, IEnumerator
		{
			private readonly Data _data;
			private int _count;
			private int _index;

			/// <summary>
			/// The count is captured at creation and is the reference value MoveNext compares
			/// against.
			/// </summary>
			internal Enumerator(Data data)
			{
				_data = data;
				_count = data.Count;
				_index = -1;
			}

			public ISceneNodeFactory Current
			{
				get
				{
					// Bounds are checked against the live count, not the snapshot, so the Current
					// check and the MoveNext check can disagree.
					if ( ( _index < 0 ) || ( _index >= _data.Count ) )
					{
						throw new InvalidOperationException( CyVisusR.String_InvalidAfterEnumOp );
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

			/// <summary>
			/// Modification is detected only by comparing the stored count with the live count. A
			/// set through the indexer, or a remove followed by an add, leaves the count unchanged
			/// and is not reported.
			/// </summary>
			public bool MoveNext()
			{
				if ( _count != _data.Count )
				{
					throw new InvalidOperationException( CyVisusR.String_EnumFailedVersion );
				}

				// The index is incremented even past the end, so after the last item Current
				// throws until Reset is called.
				return ++_index < _count;
			}

			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			}
		}

		/// <summary>
		/// Read-only view built on the same Data instance as the wrapped list. Changes made through
		/// the original list remain visible here, and every mutating member throws
		/// NotSupportedException.
		/// </summary>
		private sealed class ReadOnlySceneNodeFactoryList :
			SceneNodeFactoryList
		{
			public ReadOnlySceneNodeFactoryList(Data data) : base( data )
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
					throw new NotSupportedException( CyVisusR.String_ReadOnly );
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
					throw new NotSupportedException( CyVisusR.String_ReadOnly );
				}
			}

			public override ISceneNodeFactory this[int index]
			{
				get
				{
					return base[index];
				}
				set
				{
					throw new NotSupportedException( CyVisusR.String_ReadOnly );
				}
			}

			public override int Add(ISceneNodeFactory value)
			{
				throw new NotSupportedException( CyVisusR.String_ReadOnly );
			}

			public override void AddRange(SceneNodeFactoryList collection)
			{
				throw new NotSupportedException( CyVisusR.String_ReadOnly );
			}

			public override void AddRange(ISceneNodeFactory[] array)
			{
				throw new NotSupportedException( CyVisusR.String_ReadOnly );
			}

			public override void Clear()
			{
				throw new NotSupportedException( CyVisusR.String_ReadOnly );
			}

			/// <summary>
			/// Clones the contents through the base implementation, then wraps the new Data, so the
			/// copy stays read-only but no longer shares storage with the original.
			/// </summary>
			public override Object Clone()
			{
				var data = ((SceneNodeFactoryList)base.Clone())._data;
				return new ReadOnlySceneNodeFactoryList( data );
			}

			public override void Insert(int index, ISceneNodeFactory value)
			{
				throw new NotSupportedException( CyVisusR.String_ReadOnly );
			}

			public override void RemoveAt(int index)
			{
				throw new NotSupportedException( CyVisusR.String_ReadOnly );
			}

			public override void RemoveRange(int index, int count)
			{
				throw new NotSupportedException( CyVisusR.String_ReadOnly );
			}

			public override void Reverse()
			{
				throw new NotSupportedException( CyVisusR.String_ReadOnly );
			}

			public override void Reverse(int index, int count)
			{
				throw new NotSupportedException( CyVisusR.String_ReadOnly );
			}

			public override void Sort()
			{
				throw new NotSupportedException( CyVisusR.String_ReadOnly );
			}

			public override void Sort(IComparer comparer)
			{
				throw new NotSupportedException( CyVisusR.String_ReadOnly );
			}

			public override void Sort(int index, int count, IComparer comparer)
			{
				throw new NotSupportedException( CyVisusR.String_ReadOnly );
			}

			public override void TrimToSize()
			{
				throw new NotSupportedException( CyVisusR.String_ReadOnly );
			}
		}
	}
}
