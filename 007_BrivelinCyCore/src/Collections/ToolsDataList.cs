using System;
using System.Collections;
using Brivelin.CyCore.PlugIn;
using NineRays.Obfuscator;

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Represents a collection of ToolsData objects, that can be individually accessed by index.
	/// </summary>
	/// <remarks>Auto-generated class.</remarks>
	[Serializable]
	public class ToolsDataList : IToolsDataList, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable{
		/// <summary>
		/// Initializes a new instance of the ToolsDataList class with the specified data.
		/// </summary>
		/// <param name="data">The data for the list.</param>
		private ToolsDataList( Data data){
			_data = data;
		}

		/// <summary>
		/// Initializes a new instance of the ToolsDataList class.
		/// </summary>
		public ToolsDataList(){
			_data = new Data();
			// Starts with the same 16 slots as Data._defaultCapacity, so the first 16 adds never
			// reallocate.
			_data.Items = new ToolsData[16];
		}

		/// <summary>
		/// Initializes a new instance of the ToolsDataList class.
		/// </summary>
		/// <param name="capacity">The initial number of elements that the list can contain.</param>
		public ToolsDataList( int capacity){
			if ( capacity < 0 )
				throw new ArgumentOutOfRangeException( "capacity", capacity, "ArgumentOutOfRange_NeedNonNegNum" );
			_data = new Data();
			// A capacity of zero is allowed; the first Add then grows to 16 slots.
			_data.Items = new ToolsData[capacity];
		}

		/// <summary>
		/// Initializes a new instance of the ToolsDataList class.
		/// </summary>
		/// <param name="collection">The collection whose elements are copied to the new list.</param>
		public ToolsDataList( ToolsDataList collection){
			if ( collection == null )
				throw new ArgumentNullException( "collection" );
			_data = new Data();
			_data.Items = new ToolsData[collection.Count];
			// Copies only Count items from the source, not its spare capacity.
			AddRangeCore( collection._data.Items, collection.Count );
		}
		
		/// <summary>
		/// Initializes a new instance of the ToolsDataList class.
		/// </summary>
		/// <param name="array">The array whose elements are copied to the new list.</param>
		public ToolsDataList(ToolsData[] array){
			if ( array == null )
				throw new ArgumentNullException( "array" );
			_data = new Data();
			_data.Items = new ToolsData[array.Length];
			AddRangeCore( array, array.Length );
		}

		#region Properties

		/// <summary>
		/// Gets or sets the number of elements that the ToolsDataList can contain.
		/// </summary>
		/// <value>The number of elements that the ToolsDataList can contain.</value>
		/// <remarks>Auto-generated method.</remarks>
		public virtual int Capacity{
			get { return _data.Items.Length; }
			set{
				// Shrinking below Count would lose elements, so it is rejected.
				if ( value < _data.Count )
					throw new ArgumentOutOfRangeException( "value", value, "ArgumentOutOfRange_SmallCapacity" );
				_data.Reallocate( value );
			}
		}
		
		/// <summary>
		/// Gets the number of elements actually contained in the ToolsDataList.
		/// </summary>
		/// <value>The number of elements actually contained in the ToolsDataList.</value>
		/// <remarks>Auto-generated method.</remarks>
		public int Count{
			get { return _data.Count; }
		}
		
		/// <summary>
		/// Gets a value indicating whether the ToolsDataList has a fixed size.
		/// </summary>
		/// <remarks>Auto-generated method.</remarks>
		public virtual bool IsFixedSize{
			get { return false; }
		}

		/// <summary>
		/// Gets a value indicating whether the ToolsDataList is read-only.
		/// </summary>
		/// <remarks>Auto-generated method.</remarks>
		public virtual bool IsReadOnly{
			get { return false; }
		}

		/// <summary>
		/// Gets a value indicating whether access to the ToolsDataList is synchronized (thread-safe).
		/// </summary>
		/// <remarks>Auto-generated method.</remarks>
		public bool IsSynchronized{
			get { return false; }
		} 

		/// <summary>
		/// Gets or sets a value indicating whether the ToolsDataList enforces unique values.
		/// </summary>
		/// <remarks>Auto-generated method.</remarks>
		public virtual bool IsUnique{
			get { return _data.IsUnique; }
			set{
				// Turning uniqueness on checks the items already in the list first; if there is a
				// duplicate, it throws and the flag stays off.
				if ( value == _data.IsUnique )
					return;
				if ( value )
					EnforceUnique();
				_data.IsUnique = value;
			}
		}

		/// <summary>
		/// Gets or sets the <see cref="ToolsData"/> element with the specified key in the ToolsDataList.
		/// </summary>
		/// <value>The <see cref="ToolsData"/> element with the specified key in the ToolsDataList.</value>
		/// <remarks>Auto-generated method.</remarks>
		public ToolsData this[ System.Guid key]{
			get{ return GetByKey( key ); }
		}
		
		
		/// <summary>
		/// Gets or sets the <see cref="ToolsData"/> element at the specified index.
		/// </summary>
		/// <value>The <see cref="ToolsData"/> element.</value>
		/// <remarks>Auto-generated method.</remarks>
		public virtual ToolsData this[ int index ]{
			get{
				// validate index
				if ( index < 0 )
					throw new ArgumentOutOfRangeException( "index", index, "ArgumentOutOfRange_NeedNonNegNum" );
				if ( index >= _data.Count )
					throw new ArgumentOutOfRangeException( "index", index, "ArgumentOutOfRange_Index" );
				
				return _data.Items[index];
			}
			set{
				// validate index
				if ( index < 0 )
					throw new ArgumentOutOfRangeException( "index", index, "ArgumentOutOfRange_NeedNonNegNum" );
				if ( index >= _data.Count )
					throw new ArgumentOutOfRangeException( "index", index, "ArgumentOutOfRange_Index");
				
				// enforce unique values
				if ( _data.IsUnique )
					VerifyUnique( value, index );

				// set value
				_data.Items[index] = value;
			}
		}
		
		object IList.this[ int index ]{
			get{
				// validate index
				return this[index];
			}
			set{
				// validate index
				this[index] = (ToolsData) value;
			}
		}
		
		/// <summary>
		/// Gets an object that can be used to synchronize access to the ToolsDataList.
		/// </summary>
		/// <value>An object that can be used to synchronize access to the ToolsDataList.</value>
		/// <remarks>Auto-generated method.</remarks>
		public object SyncRoot{
			get { return _data; }
		}
		
		#endregion
		
		#region Write Methods
		/// <summary>
		/// Adds an <see cref="ToolsData"/> to the end of the ToolsDataList.
		/// </summary>
		/// <param name="value">The <see cref="ToolsData"/> to be added to the end of the ToolsDataList. The value can be a null reference (Nothing in Visual Basic).</param>
		/// <returns>The ToolsDataList index at which the value has been added.</returns>
		/// <remarks>Auto-generated method.</remarks>
		public virtual int Add( ToolsData value ){
			// enforce unique values
			if ( _data.IsUnique )
				VerifyNew( value );
			
			// ensure capacity
			int index = _data.Count;
			// Grows only when the array is full; Grow at least doubles the array, so a run of adds
			// takes amortized constant time per add.
			if ( index == _data.Items.Length )
				_data.Grow( index + 1 );

			// add value
			_data.Items[index] = value;
			// Post-increment returns the index the value was written to, then counts it.
			return _data.Count++;
		}
		int IList.Add( Object value ){
			return Add( (ToolsData) value );
		}
		
		/// <summary>
		/// Adds the elements of an ToolsDataList to the end of the ToolsDataList.
		/// </summary>
		/// <param name="collection">The ToolsDataList whose elements should be added to the end of the ToolsDataList.</param>
		/// <remarks>Auto-generated method.</remarks>
		public virtual void AddRange( ToolsDataList collection){
			if ( collection == null )
				throw new ArgumentNullException( "collection" );
			
			AddRangeCore( collection._data.Items, collection.Count );
		}
		
		/// <summary>
		/// Adds the elements of an ToolsData array to the end of the ToolsDataList.
		/// </summary>
		/// <param name="array">The array whose elements should be added to the end of the ToolsDataList.</param>
		/// <remarks>Auto-generated method.</remarks>
		public virtual void AddRange(ToolsData[] array){
			if ( array == null )
				throw new ArgumentNullException( "array" );
			
			AddRangeCore( array, array.Length );
		}

		/// <summary>
		/// Searches the entire sorted ToolsDataList for an <see cref="ToolsData"/> using the specified comparer and returns the zero-based index of the element.
		/// </summary>
		/// <param name="value">The <see cref="ToolsData"/> to locate.  The value can be a null reference (Nothing in Visual Basic).</param>
		/// <param name="comparer">The IComparer implementation to use when comparing elements.</param>
		/// <returns>The zero-based index of <em>value</em> in the sorted ToolsDataList, if <em>value</em> is found; otherwise, a negative number.</returns>
		/// <remarks>Auto-generated method.</remarks>
		public int BinarySearch( ToolsData value, IComparer comparer){
			// Searches only the first Count items so the null slots past the end do not affect the
			// result.
			return Array.BinarySearch( (Array) _data.Items, 0, _data.Count, value, comparer );
		}
		
		/// <summary>
		/// Searches a range of elements in the sorted ToolsDataList for an element using the specified comparer and returns the zero-based index of the element.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to search.</param>
		/// <param name="count">The length of the range to search.</param>
		/// <param name="value">The <see cref="ToolsData"/> to locate.  The value can be a null reference (Nothing in Visual Basic).</param>
		/// <param name="comparer">The IComparer implementation to use when comparing elements.</param>
		/// <returns>The zero-based index of <em>value</em> in the sorted ToolsDataList, if <em>value</em> is found; otherwise, a negative number.</returns>
		/// <remarks>Auto-generated method.</remarks>
		public int BinarySearch( int index, int count, ToolsData value, IComparer comparer ){
			if ( index < 0 )
				throw new ArgumentOutOfRangeException( "index", index, "ArgumentOutOfRange_NeedNonNegNum" );
			if ( count < 0 )
				throw new ArgumentOutOfRangeException( "count", count, "ArgumentOutOfRange_NeedNonNegNum" );
			if ( index + count > _data.Count )
				throw new ArgumentException( "Argument_InvalidOffLen" );

			return Array.BinarySearch( (Array) _data.Items, index, count, value, comparer );
		}
		
		/// <summary>
		/// Removes all elements from the ToolsDataList.
		/// </summary>
		/// <remarks>Auto-generated method.</remarks>
		public virtual void Clear(){
			if ( _data.Count == 0 )
				return;
			// Clears the used slots so the list no longer holds references to the removed items.
			Array.Clear( _data.Items, 0, _data.Count );
			_data.Count = 0;
		}

		/// <summary>
		/// Creates a shallow copy of the ToolsDataList.
		/// </summary>
		/// <remarks>Auto-generated method.</remarks>
		public virtual object Clone(){
			// The copy is exactly Count in size, so the copy has no spare capacity, and it keeps
			// the unique setting.
			ToolsDataList list = new ToolsDataList( _data.Count );
			Array.Copy( _data.Items, 0, list._data.Items, 0, _data.Count );
			list._data.Count = _data.Count;
			list._data.IsUnique = _data.IsUnique;
			return list;
		}
		
		/// <summary>
		/// Determines whether the ToolsDataList contains the specific element.
		/// </summary>
		/// <param name="value">The <see cref="ToolsData"/> to locate.  The value can be a null reference (Nothing in Visual Basic).</param>
		/// <returns>True if contains the value.</returns>
		/// <remarks>Auto-generated method.</remarks>
		public bool Contains( ToolsData value){
			return ( IndexOf( value ) >= 0 );
		}
		bool IList.Contains( object value ){
			return Contains( (ToolsData) value );
		}
		
		/// <summary>
		/// Determines whether the ToolsDataList contains an element with the specified key.
		/// </summary>
		/// <param name="key">The key to locate in the ToolsDataList.</param>
		/// <returns>true if the ToolsDataList contains an element with the specified key; otherwise, false.</returns>
		/// <remarks>Auto-generated method.</remarks>
		public bool ContainsKey(  System.Guid key ){
			return ( IndexOfKey( key ) >= 0 );
		}
		
		/// <summary>
		/// Copies the entire ToolsDataList to a one-dimensional <see cref="ToolsData"/> array.
		/// </summary>
		/// <param name="array">The one-dimensional <see cref="ToolsData"/> array to copy to.</param>
		/// <remarks>Auto-generated method.</remarks>
		public void CopyTo(ToolsData[] array){
			((ICollection) this).CopyTo( array, 0 );
		}
		
		/// <summary>
		/// Copies the entire ToolsDataList to a one-dimensional <see cref="ToolsData"/> array.
		/// </summary>
		/// <param name="array">The one-dimensional <see cref="ToolsData"/> array to copy to.</param>
		/// <param name="arrayIndex">The zero-based relative index in <em>array</em> at which copying begins.</param>
		/// <remarks>Auto-generated method.</remarks>
		public void CopyTo(ToolsData[] array, int arrayIndex){
			((ICollection) this).CopyTo( array, arrayIndex );
		}		
		/// <summary>
		/// Copies the ToolsDataList or a portion of it to a one-dimensional array.
		/// </summary>
		/// <param name="array">The one-dimensional <see cref="ToolsData"/> array that is the destination of the elements copied from ToolsDataList.</param>
		/// <param name="arrayIndex">The zero-based index in <em>array</em> at which copying begins.</param>
		/// <remarks>Auto-generated method.</remarks>
		void ICollection.CopyTo( Array array, int arrayIndex){
			// Checks the arguments before copying, so a bad array or index throws without a
			// partial copy.
			_data.CopyTo( array, arrayIndex );
			Array.Copy( _data.Items, 0, array, arrayIndex, _data.Count );
		}
		
		/// <summary>
		/// Gets the <see cref="ToolsData"/> element specified by the key.
		/// </summary>
		/// <param name="key">The key for the element to get.</param>
		/// <returns>The <see cref="ToolsData"/> element specified by the key.</returns>
		/// <remarks>Auto-generated method.</remarks>
		public ToolsData GetByKey(  System.Guid key ){
			int index = IndexOfKey( key );
			if ( index >= 0 )
				return _data.Items[index];
			return null;
		}
		
		/// <summary>
		/// Returns an enumerator that can iterate through the ToolsDataList.
		/// </summary>
		/// <returns>An <see cref="IToolsDataEnumerator"/> for the entire ToolsDataList.</returns>
		/// <remarks>Auto-generated method.</remarks>
		public IToolsDataEnumerator GetEnumerator(){
			return new Enumerator( _data );
		}
		IEnumerator IEnumerable.GetEnumerator(){
			return (IEnumerator) ( this.GetEnumerator() );
		}
		

		/// <summary>
		/// Searches for the specified <see cref="ToolsData"/> and returns the zero-based index of the first occurrence within the ToolsDataList.
		/// </summary>
		/// <param name="value">The <see cref="ToolsData"/> to locate. The value can be a null reference (Nothing in Visual Basic).</param>
		/// <returns>The zero-based index of the first occurrence of <em>value</em>, if found; otherwise, -1.</returns>
		/// <remarks>Auto-generated method.</remarks>
		public int IndexOf(ToolsData value){
			int count = _data.Count;
			ToolsData[] items = _data.Items;
			// Null is matched by reference, because calling Equals on a null value would throw.
			if ( value == null ){
				for ( int index = 0; index < count; index++ )
					if ( items[index] == null )
						return index;
				return -1;
			}
			for ( int index = 0; index < count; index++ )
				if ( value.Equals( items[index] ) )
					return index;
			return -1;
		}
		int IList.IndexOf( object value ){
			return IndexOf( (ToolsData) value );
		}
		
		/// <summary>
		/// Returns the zero-based index of the <see cref="ToolsData"/> element specified by the key.
		/// </summary>
		/// <param name="key">The <see cref="ToolsData"/> to locate. The value can be a null reference (Nothing in Visual Basic).</param>
		/// <returns>The zero-based index of the element specified by the key.</returns>
		/// <remarks>Auto-generated method.</remarks>
		public int IndexOfKey(  System.Guid key ){
			int count = _data.Count;
			ToolsData[] items = _data.Items;
			for ( int index = 0; index < count; index++ ){
				// Null slots are skipped; if several items share a ToolID, the first one wins.
				if ( items[index] != null && ( key == items[index].ToolID ) )
					return index;
			}
			return -1;
		}
		
		/// <summary>
		/// Inserts an element into the ToolsDataList at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index at which the value should be inserted.</param>
		/// <param name="value">The <see cref="ToolsData"/> to insert.</param>
		/// <remarks>Auto-generated method.</remarks>
		public virtual void Insert( int index, ToolsData value){
			int count = _data.Count;
			if ( index < 0 )
				throw new ArgumentOutOfRangeException( "index", index, "ArgumentOutOfRange_NeedNonNegNum" );
			// An index equal to Count is allowed and appends to the end.
			if ( index > count )
				throw new ArgumentOutOfRangeException( "index", index, "ArgumentOutOfRange_ListInsert" );
			
			// enforce unique values
			if ( _data.IsUnique )
				VerifyNew( value );

			// ensure capacity
			if ( count == _data.Items.Length )
				_data.Grow( count + 1 );

			// insert value
			if ( index < count ) 
				Array.Copy( _data.Items, index, _data.Items, index + 1, count - index );
			_data.Items[index] = value;
			_data.Count++;
		}
		void IList.Insert( int index, object value){
			Insert( index, (ToolsData) value );
		}
		
		/// <summary>
		/// Returns a read-only IList wrapper for the specified ToolsDataList.
		/// </summary>
		/// <param name="collection">The ToolsDataList to wrap.</param>
		/// <returns>A read-only IList wrapper around the ToolsDataList.</returns>
		/// <remarks>Auto-generated method.</remarks>
		public static ToolsDataList ReadOnly( ToolsDataList collection){
			if ( collection == null )
				throw new ArgumentNullException( "collection" );
			// The wrapper shares the same Data, so changes to the source list show through the
			// wrapper.
			return new ReadOnlyToolsDataList( collection._data );
		}
		
		/// <summary>
		/// Removes the first occurrence of a specific <see cref="ToolsData"/> from the ToolsDataList.
		/// </summary>
		/// <param name="value">The <see cref="ToolsData"/> to remove from the ToolsDataList. The value can be a null reference (Nothing in Visual Basic).</param>
		/// <remarks>Auto-generated method.</remarks>
		public void Remove( ToolsData value){
			// Remove should be a no-op if the item does not exist in the list, not an exception
			int index = IndexOf( value );
			if ( index >= 0 )
				RemoveAt( index );
		}
		void IList.Remove( Object value ){
			Remove( (ToolsData) value );
		}
		
		/// <summary>
		/// Removes the element at the specified index of the ToolsDataList.
		/// </summary>
		/// <param name="index">The zero-based index of the element to remove.</param>
		/// <remarks>Auto-generated method.</remarks>
		public virtual void RemoveAt(int index){
			// validate index
			if ( index < 0 )
				throw new ArgumentOutOfRangeException( "index", index, "ArgumentOutOfRange_NeedNonNegNum" );
			if ( index >= _data.Count )
				throw new ArgumentOutOfRangeException( "index", index, "ArgumentOutOfRange_Index" );
			
			Data data = _data;
			// Count is decreased first, so count is now the index of the last slot; that slot is
			// cleared below after the tail moves down.
			int count = --data.Count;
			ToolsData[] items = _data.Items;
			
			// copy elements down
			if ( index < count )
				Array.Copy( items, index + 1, items, index, count - index );
		
			// "remove" element at the end
			items[count] = null;
		}
		
		/// <summary>
		/// Removes a range of elements from the ToolsDataList.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range of elements to remove.</param>
		/// <param name="count">The the number of elements to remove.</param>
		/// <remarks>Auto-generated method.</remarks>
		public virtual void RemoveRange(int index, int count){
			if ( index < 0 )
				throw new ArgumentOutOfRangeException( "index", index, "ArgumentOutOfRange_NeedNonNegNum" );
			if ( count < 0 )
				throw new ArgumentOutOfRangeException( "count", count, "ArgumentOutOfRange_NeedNonNegNum" );
			if ( index + count > _data.Count )
				throw new ArgumentException( "Argument_InvalidOffLen" );
			
			if ( count == 0 )
				return;

			// remove elements
			_data.Count -= count;
			// The tail after the removed range is moved down, and the now-unused slots at the end
			// are cleared, for example removing 2 items at index 1 from 5 moves items 3 and 4 to
			// slots 1 and 2 and clears slots 3 and 4.
			if ( index < _data.Count )
				Array.Copy( _data.Items, index + count, _data.Items, index, _data.Count - index );
			
			// "remove" elements at the end
			Array.Clear( _data.Items, _data.Count, count );
		}
		
		/// <summary>
		/// Reverses the order of the elements in the ToolsDataList.
		/// </summary>
		/// <remarks>Auto-generated method.</remarks>
		public virtual void Reverse() { 
			if ( _data.Count > 1 )
				Array.Reverse( _data.Items, 0, _data.Count );
		}

		/// <summary>
		/// Reverses the order of the elements in the specified range of the ToolsDataList.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to reverse.</param>
		/// <param name="count">The number of elements in the range to reverse.</param>
		/// <remarks>Auto-generated method.</remarks>
		public virtual void Reverse( int index, int count){
			// validate arguments
			if ( index < 0 )
				throw new ArgumentOutOfRangeException( "index", index, "ArgumentOutOfRange_NeedNonNegNum" );
			if ( count < 0 )
				throw new ArgumentOutOfRangeException( "count", count, "ArgumentOutOfRange_NeedNonNegNum" );
			if ( index + count > _data.Count )
				throw new ArgumentException( "Argument_InvalidOffLen" );

			if ( count > 1 && _data.Count > 1 )
				Array.Reverse( _data.Items, index, count );
		}
		
		/// <summary>
		/// Sorts the elements in the ToolsDataList.
		/// </summary>
		/// <remarks>Auto-generated method.</remarks>
		public virtual void Sort(){
			if ( _data.Count > 1 )
				Array.Sort( _data.Items, 0, _data.Count );
		}

		/// <summary>
		/// Sorts the elements in the ToolsDataList using the specified comparer.
		/// </summary>
		/// <remarks>Auto-generated method.</remarks>
		public virtual void Sort( IComparer comparer){
			if ( _data.Count > 1 )
				Array.Sort( _data.Items, 0, _data.Count, comparer );
		}

		/// <summary>
		/// Sorts the elements in a range of elements in ToolsDataList using the specified comparer.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to sort.</param>
		/// <param name="count">The length of the range to sort.</param>
		/// <param name="comparer">The IComparer implementation to use when comparing elements.</param>
		/// <remarks>Auto-generated method.</remarks>
		public virtual void Sort(int index, int count, IComparer comparer){
			if ( index < 0 )
				throw new ArgumentOutOfRangeException( "index", index, "ArgumentOutOfRange_NeedNonNegNum" );
			if ( count < 0 )
				throw new ArgumentOutOfRangeException( "count", count, "ArgumentOutOfRange_NeedNonNegNum" );
			if ( index + count > _data.Count )
				throw new ArgumentException( "Argument_InvalidOffLen" );

			if ( count > 1 && _data.Count > 1 )
				Array.Sort( _data.Items, index, count, comparer );
		}

		/// <summary>
		/// Copies the elements of the ToolsDataList to a new <see cref="ToolsData"/> array.
		/// </summary>
		/// <returns> An array containing copies of the elements of the ToolsDataList.</returns>
		/// <remarks>Auto-generated method.</remarks>
		public ToolsData[] ToArray(){
			ToolsData[] array = new ToolsData[_data.Count];
			Array.Copy( _data.Items, array, _data.Count );
			return array;
		}
		
		/// <summary>
		/// Sets the capacity to the actual number of elements in the ToolsDataList.
		/// </summary>
		/// <remarks>Auto-generated method.</remarks>
		public virtual void TrimToSize(){
			_data.Reallocate( _data.Count);
		}
		#endregion
		
		#region Private Methods

		/// <summary>
		/// Adds the elements of an ToolsData array or the first N elements of a ToolsDataList to the end of the ToolsDataList.
		/// </summary>
		/// <param name="items">The array or ToolsDataList whose elements should be added to the end of the ToolsDataList.</param>
		/// <param name="count">The number of elements to add to the end of the ToolsDataList.</param>
		/// <remarks>Auto-generated method.</remarks>
		private void AddRangeCore(ToolsData[] items, int count){
			if ( count == 0 )
				return;

			// enforce unique values
			if ( _data.IsUnique ){
				// Items are checked against the list and against the earlier items of the added
				// batch.
				for ( int i = 0; i < count; i++ ){
					VerifyNew( items[i] );
					for ( int j = 0; j < i; j++ )
						if ( items[i] == null ? items[j] == null : items[i].Equals( items[j] ) )
							throw new NotSupportedException( "NotSupported_ListUniqueViolation");
				}
			}

			// ensure capacity
			if ( _data.Count + count > _data.Items.Length)
				_data.Grow( _data.Count + count );

			// add items
			Array.Copy( items, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		}

		/// <summary>
		/// Verify that all items are unique.
		/// </summary>
		/// <remarks>Auto-generated method.</remarks>
		private void EnforceUnique(){
			ToolsData[] items = _data.Items;
			// Walks backwards; when IndexOf finds an earlier equal item, i is a duplicate. Index 0
			// cannot be a duplicate of an earlier item.
			for ( int i = _data.Count - 1; i > 0; i-- ){
				if ( IndexOf( items[i] ) < i )
					throw new InvalidOperationException( "InvalidOperation_ListUniqueViolation");
			}
		}

		/// <summary>
		/// Verify that the new value is unique.
		/// </summary>
		/// <param name="value">New value to verify.</param>
		/// <remarks>Auto-generated method.</remarks>
		private void VerifyNew( ToolsData value ){
			if ( IndexOf( value ) >= 0 )
				throw new NotSupportedException( "NotSupported_ListUniqueViolation");
		}

		/// <summary>
		/// Verify that the new value is unique.
		/// </summary>
		/// <param name="value">New value to verify.</param>
		/// <param name="index">Index of the value to replace.</param>
		/// <remarks>Auto-generated method.</remarks>
		private void VerifyUnique( ToolsData value, int index ){
			int vindex = IndexOf( value );
			if ( vindex >= 0 ){
				// Finding the value at its own index is not a conflict, because that slot is being
				// replaced.
				if ( vindex != index )
					throw new NotSupportedException( "NotSupported_ListUniqueViolation");
			}
		}
		#endregion

		#region enumerator
		/// <summary>
		/// Enumerator can be used to iterate through a collection.
		/// </summary>
		/// <remarks>Auto-generated method.</remarks>
		[Serializable]
		private sealed class Enumerator : IToolsDataEnumerator, System.Collections.IEnumerator{
			private readonly Data _data;
			private int _count;
			private int _index;
			
			/// <summary>
			/// Initializes a new instance of the Enumerator class for the given ToolsDataList.
			/// </summary>
			/// <param name="data">The data for the collection.</param>
			/// <remarks>Auto-generated method.</remarks>
			internal Enumerator( Data data){
				_data = data;
				// Saves the count so that MoveNext can detect adds or removes during enumeration;
				// setting an item does not change Count, so it is not detected.
				_count = data.Count;
				_index = -1;
			}
			
			/// <summary>
			/// Gets the current element in the ToolsDataList.
			/// </summary>
			/// <value>The current element in the ToolsDataList.</value>
			/// <remarks>Auto-generated method.</remarks>
			public ToolsData Current{
				get{
					if ( _index < 0 || _index >= _data.Count )
						throw new InvalidOperationException( "InvalidOperation_EnumOpCantHappen");
					return _data.Items[_index];
				}
			}
			object IEnumerator.Current{
				get { return Current; }
			}
			
			/// <summary>
			/// Advances the enumerator to the next element of the ToolsDataList.
			/// </summary>
			/// <returns>true if the enumerator was successfully advanced to the next element; false if the enumerator has passed the end of the ToolsDataList</returns>
			/// <remarks>Auto-generated method.</remarks>
			public bool MoveNext() { 
				if ( _count != _data.Count )
					throw new InvalidOperationException( "InvalidOperation_EnumFailedVersion");
				return (++_index < _count);
			}
			
			/// <summary>
			/// Sets the enumerator to its initial position, which is before the first element in the ToolsDataList.
			/// </summary>
			/// <remarks>Auto-generated method.</remarks>
			public void Reset() { 
				_count = _data.Count;
				_index = -1;
			}
		}
		#endregion

		#region Data
		/// <summary>
		/// Internal class representing the data for the collection.
		/// </summary>
		[Serializable]
		[NotObfuscate]
		private sealed class Data{
			[NotObfuscate]
			public const int _defaultCapacity = 16;
			[NotObfuscate]
			public ToolsData[] Items;
			[NotObfuscate]
			public int Count;
			[NotObfuscate]
			public bool IsUnique;

			/// <summary>
			/// Initializes a new instance of the Data class.
			/// </summary>
			/// <remarks>Auto-generated method.</remarks>
			public Data(){
			}
			
			/// <summary>
			/// Validates that the data can be copied to the given array.
			/// </summary>
			/// <param name="array">The array to copy to.</param>
			/// <param name="arrayIndex">The zero based index into the array to start the copy.</param>
			/// <remarks>Auto-generated method.</remarks>
			public void CopyTo( Array array, int arrayIndex){
				if ( array == null )
					throw new ArgumentNullException( "array" );
				if ( array.Rank > 1 )
					throw new ArgumentException( "Arg_RankMultiDimNotSupported", "array" );
				if ( arrayIndex == 0 && this.Count == 0 ) // Nothing to copy
					return;
				if ( arrayIndex < 0 )
					throw new ArgumentOutOfRangeException( "arrayIndex", arrayIndex, "ArgumentOutOfRange_NeedNonNegNum");
				if ( arrayIndex >= array.Length )
					throw new ArgumentException( "Arg_IndexOutOfRangeException", "arrayIndex");
				if ( this.Count > array.Length - arrayIndex )
					throw new ArgumentException( "Argument_InvalidOffLen", "array" );
			}
			
			/// <summary>
			/// Grows the data array.
			/// </summary>
			/// <remarks>Auto-generated method.</remarks>
			public void Grow( int capacity){
				// Doubles the size, or starts at 16 from an empty array, but never grows to less
				// than the requested capacity.
				int newCapacity = ( Items.Length == 0 ) ? _defaultCapacity : Items.Length * 2;
				if ( newCapacity < capacity )
					newCapacity = capacity;
				Reallocate( newCapacity );
			}

			/// <summary>
			/// Reallocates the data array.
			/// </summary>
			/// <param name="capacity">The new capacity.</param>
			/// <remarks>Auto-generated method.</remarks>
			public void Reallocate( int capacity){
				if ( capacity == Items.Length )
					return;
				// A requested capacity of zero gives 16 slots, so TrimToSize on an empty list
				// never leaves a zero-length array.
				if ( capacity == 0 ){
					Items = new ToolsData[_defaultCapacity];
					return;
				}
				ToolsData[] newArray = new ToolsData[capacity];
				// Copies only Count items; the caller has made sure the new capacity is at least
				// Count.
				Array.Copy( Items, newArray, Count );
				Items = newArray;
			}
		}
		
		[NotObfuscate]
		private readonly Data _data;
		#endregion

		#region ReadOnlyToolsDataList
		/// <summary>
		/// Internal readonly ToolsDataList class.
		/// </summary>
		/// <remarks>Auto-generated method.</remarks>
		private sealed class ReadOnlyToolsDataList : ToolsDataList{
			/// <summary>
			/// Shares the wrapped list's Data; every method that changes the list is overridden
			/// below to throw.
			/// </summary>
			public ReadOnlyToolsDataList( Data data) : base( data ){}

			public override int Capacity {
				get{ return base.Capacity; }
				set{ throw new NotSupportedException( "NotSupported_ReadOnlyCollection");	}
			}
			public override bool IsFixedSize{
				get{ return true; }
			}
			public override bool IsReadOnly{
				get{ return true; }
			}
			public override bool IsUnique{
				get{ return base.IsUnique; }
				set{ throw new NotSupportedException( "NotSupported_ReadOnlyCollection"); }
			}
			public override ToolsData this[ int index ]{
				get{ return base[index];}
				set{ throw new NotSupportedException( "NotSupported_ReadOnlyCollection"); }
			}
			public override int Add( ToolsData value){
				throw new NotSupportedException( "NotSupported_ReadOnlyCollection");
			}
			public override void AddRange( ToolsDataList value){
				throw new NotSupportedException( "NotSupported_ReadOnlyCollection");
			}
			public override void AddRange(ToolsData[] value){
				throw new NotSupportedException( "NotSupported_ReadOnlyCollection");
			}
			public override void Clear(){
				throw new NotSupportedException( "NotSupported_ReadOnlyCollection");
			}
			public override object Clone(){
				// The clone is a separate copy that is itself read-only, not a view of the
				// original.
				return new ReadOnlyToolsDataList( ((ToolsDataList) base.Clone())._data );
			}
			public override void Insert( int index, ToolsData value){
				throw new NotSupportedException( "NotSupported_ReadOnlyCollection");
			}
			public override void RemoveAt(int index){
				throw new NotSupportedException( "NotSupported_ReadOnlyCollection");
			}
			public override void RemoveRange(int index, int count){
				throw new NotSupportedException( "NotSupported_ReadOnlyCollection");
			}
			public override void Reverse() { 
				throw new NotSupportedException( "NotSupported_ReadOnlyCollection");
			}
			public override void Reverse( int index, int count){
				throw new NotSupportedException( "NotSupported_ReadOnlyCollection");
			}
			public override void Sort() { 
				throw new NotSupportedException( "NotSupported_ReadOnlyCollection");
			}
			public override void Sort( IComparer comparer){
				throw new NotSupportedException( "NotSupported_ReadOnlyCollection");
			}
			public override void Sort( int index, int count, IComparer comparer ){
				throw new NotSupportedException( "NotSupported_ReadOnlyCollection");
			}
			public override void TrimToSize(){
				throw new NotSupportedException( "NotSupported_ReadOnlyCollection");
			}
		} 
		#endregion
	}
}
