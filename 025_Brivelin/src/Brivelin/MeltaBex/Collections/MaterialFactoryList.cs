using System;
using System.Collections;
using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;
using NineRays.Obfuscator;

namespace Brivelin.MeltaBex.Collections
{
	/// <summary>
	/// List of IMaterialFactory
	/// </summary>
	[Serializable]
	public class MaterialFactoryList: IMaterialFactoryList, IList
	{
		#region Fields

		[NotObfuscateAttribute]
		private readonly Data _data;

		#endregion

		#region Constructors

		/// <summary>
		/// Shares the given Data instead of allocating one. ReadOnlyMaterialFactoryList uses this
		/// so that both objects see the same storage.
		/// </summary>
		private MaterialFactoryList(Data data)
		{
			_data = data;
		}

		/// <summary>
		/// Initializes a new instance of the List class that is empty and has the default initial capacity.
		/// </summary>
		public MaterialFactoryList()
		{
			_data = new Data();
			// Starts with DefaultCapacity slots, so the first 16 adds do not reallocate.
			_data.Items = new IMaterialFactory[Data.DefaultCapacity];
		}

		/// <summary>
		/// Initializes a new instance of the List class that is empty and has the specified initial capacity.
		/// </summary>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// <i>capacity</i> is less than zero.
		/// </exception>
		public MaterialFactoryList(int capacity)
		{
			if (capacity<0)
				throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1044_paraName_capacity,capacity,ResourceStrings.S_queue1015_args0060);
			_data = new Data();
			// A capacity of zero is allowed here. The first Add then grows the array to
			// DefaultCapacity.
			_data.Items = new IMaterialFactory[capacity];
		}

		/// <summary>
		/// Initializes a new instance of the List class that contains elements copied from the specified list.
		/// </summary>
		/// <exception cref="BaseArgumentNullException">
		/// <i>collection</i> is null.
		/// </exception>
		public MaterialFactoryList(MaterialFactoryList collection)
		{
			if (collection==null)
				throw new BaseArgumentNullException(ResourceStrings.S_queue1015_paraName_collection);
			_data = new Data();
			// Sized exactly to the source count, so AddRange does not need to grow the array.
			_data.Items = new IMaterialFactory[collection.Count];
			AddRange(collection._data.Items,collection.Count);
		}

		/// <summary>
		/// Initializes a new instance of the List class that contains elements copied from the specified array.
		/// </summary>
		/// <exception cref="BaseArgumentNullException">
		/// <i>array</i> is null.
		/// </exception>
		public MaterialFactoryList(IMaterialFactory[] array)
		{
			if (array==null)
				throw new BaseArgumentNullException(ResourceStrings.S_queue1044_paraName_array);
			_data = new Data();
			_data.Items = new IMaterialFactory[array.Length];
			AddRange(array,array.Length);
		}

		#endregion

		#region Properties

		/// <summary>
		/// Size of the internal array the <i>MaterialFactoryList</i> uses to store the elements which you are adding to it.
		/// This value is always bigger or equal to <i>Count</i> property.
		/// </summary>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// <i>value</i> is less than the current number of elements in <i>MaterialFactoryList</i>.
		/// </exception>
		public virtual int Capacity 
		{
			get 
			{
				return _data.Items.Length;
			}
			set 
			{
				// Rejects values below Count, because SetCapacity copies Count elements and would
				// run past a smaller array.
				if (value<_data.Count)
					throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1022_args0167,value,ResourceStrings.S_queue1022_paraName_value);
				_data.SetCapacity(value);
			}
		}

		/// <summary>
		/// The number of element in the <i>MaterialFactoryList</i>.
		/// For internal reasons this value may be smaller then <i>Capacity</i> property.
		/// </summary>
		public int Count 
		{ 
			get 
			{
				return _data.Count;
			}
		}

		/// <summary>
		/// Indicates whether the <i>MaterialFactoryList</i> can change the number of elements in it.
		/// </summary>
		/// <value>False.</value>
		public virtual bool IsFixedSize 
		{
			get 
			{
				return false;
			}
		}

		/// <summary>
		/// Indicates whether elements in the <i>MaterialFactoryList</i> can be changed.
		/// </summary>
		/// <value>False.</value>
		public virtual bool IsReadOnly 
		{
			get 
			{
				return false;
			}
		}

		/// <summary>
		/// Indicates whether the <i>MaterialFactoryList</i> is safe to use in multithreaded operations.
		/// </summary>
		/// <value>False.</value>
		public bool IsSynchronized 
		{
			get 
			{
				return false;
			}
		}

		/// <summary>
		/// Indicates whether <i>MaterialFactoryList</i> allows duplicated elements in it.
		/// </summary>
		/// <exception cref="InvalidOperationException">
		/// When setting this property to <i>true</i> and when <i>MaterialFactoryList</i> contains duplicated elements.
		/// </exception>
		public virtual bool IsUnique 
		{
			get 
			{
				return _data.IsUnique;
			}
			set 
			{
				// Setting the current value again does nothing and skips the full duplicate scan.
				if (value==_data.IsUnique)
					return;
				// Turning uniqueness on validates the existing contents first, so the flag stays
				// false if a duplicate is found.
				if (value==true)
					EnsureUnique();
				_data.IsUnique = value;
			}
		}

		/// <summary>
		/// To get or set this element of the <i>MaterialFactoryList</i> by its index.
		/// </summary>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// <i>index</i> is less than zero, <i>index</i> is equal to or greater than <i>Count</i>.
		/// </exception>
		/// <exception cref="NotSupportedException">
		/// When setting this property, the caller tries to add a duplicated element to the list and <i>IsUnique</i> is <i>true</i> .
		/// </exception>
		public virtual IMaterialFactory this[int index] 
		{
			get 
			{
				if (index<0)
					throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1015_paraName_index,index,ResourceStrings.S_queue1023_args0160);
				if (index>=_data.Count)
					throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1015_paraName_index,index,ResourceStrings.S_queue1023_args0161);
				return _data.Items[index];
			}
			set 
			{
				if (index<0)
					throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1015_paraName_index,index,ResourceStrings.S_queue1021_args0165);
				if (index>=_data.Count)
					throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1015_paraName_index,index,ResourceStrings.S_queue1021_args0166);
				// Checked before the write, so a rejected duplicate leaves the slot unchanged.
				if (_data.IsUnique)
					EnsureUnique(value,index);
				_data.Items[index] = (IMaterialFactory)value;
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
				// A value of the wrong type fails at this cast with InvalidCastException before
				// any index check runs.
				this[index] = (IMaterialFactory)value;
			}
		}

		/// <summary>
		/// Object that can be used to synchronize access to the <i>MaterialFactoryList</i>. 
		/// </summary>
		/// <value>Object that can be used to synchronize access to the <i>MaterialFactoryList</i>. </value>
		public object SyncRoot 
		{
			get 
			{
				 // Returns the shared Data, so this list and any read-only view made from it lock
				 // on the same object.
				 return _data;
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// Adds an element to the end of the <i>MaterialFactoryList</i>. 
		/// </summary>
		/// <param name="value">Element to be added.</param>
		/// <returns>The index at which the <i>value</i> has been added.</returns>
		/// <exception cref="NotSupportedException">
		/// The caller attempts to add a duplicated element when <i>IsUnique</i> is <i>true</i>.
		/// </exception>
		public virtual int Add(IMaterialFactory value)
		{
			if (_data.IsUnique == true)
				EnsureUnique(value);
			int index = _data.Count;
			// Capacity is grown only when the array is exactly full, and EnsureCapacity usually
			// doubles it, so repeated adds cost constant time on average.
			if (index == _data.Items.Length)
				_data.EnsureCapacity(index + 1);
			_data.Items[index] = (IMaterialFactory)value;
			// Post-increment returns the old Count, which is the index where the value was stored.
			return _data.Count++;
		}
		int IList.Add(object value)
		{
			return Add((IMaterialFactory)value);
		}

		/// <summary>
		/// Copies the elements of the specified <i>MaterialFactoryList</i> to the end of the current <i>MaterialFactoryList</i>. 
		/// </summary>
		/// <param name="collection">MaterialFactoryList containing elements to be copied to the current <i>MaterialFactoryList</i>.</param>
		/// <exception cref="BaseArgumentNullException">
		/// <i>collection</i> is null.
		/// </exception>
		/// <exception cref="NotSupportedException">
		/// The caller attempts to add a duplicated element when <i>IsUnique</i> is <i>true</i>.
		/// </exception>
		public virtual void AddRange(MaterialFactoryList collection)
		{
			if (collection==null)
				throw new BaseArgumentNullException(ResourceStrings.S_queue1015_paraName_collection);
			AddRange(collection._data.Items,collection.Count);
		}

		/// <summary>
		/// Copies the elements of the specified array to the end of the current <i>MaterialFactoryList</i>. 
		/// </summary>
		/// <param name="array">Array containing elements to be copied to the current <i>MaterialFactoryList</i>.</param>
		/// <exception cref="BaseArgumentNullException">
		/// <i>array</i> is null.
		/// </exception>
		/// <exception cref="NotSupportedException">
		/// The caller attempts to add a duplicated element when <i>IsUnique</i> is <i>true</i>.
		/// </exception>
		public virtual void AddRange(IMaterialFactory[] array)
		{
			if (array==null)
				throw new BaseArgumentNullException(ResourceStrings.S_queue1044_paraName_array);
			AddRange(array,array.Length);
		}

		/// <summary>
		/// Searches a range of elements in the sorted <i>MaterialFactoryList</i> for an element using the specified comparer and returns the zero-based index of the element.
		/// </summary>
		/// <param name="value">The object to locate. The value can be null.</param>
		/// <param name="comparer">The comparer to use when comparing elements.-or-null to use the default comparer, which is the implementation of the <i>Comparable</i> for the element type.</param>
		/// <returns>
		/// The zero-based index of <i>value</i>. If only the default comparer is used (null being passed as the argument): 
		/// if <i>value</i> is equal to one of the elements, the index of the element will be returned, otherwise a negative number which is the bitwise complement of (the index of the next element that is larger than <i>value</i> or, if there is no larger element, the bitwise
		/// complement of <i>Count</i>) is returned.
		/// </returns>
		/// <exception cref="InvalidOperationException">
		/// null is passed as the argument and the element type of the list does not implement <i>Comparable</i>.
		/// </exception>
		public int BinarySearch(IMaterialFactory value,IComparer comparer) 
		{
			// Searches only the first Count slots, because the unused capacity past Count holds
			// nulls that would break the ordering.
			return Array.BinarySearch(_data.Items,0,_data.Count,value,comparer);
		}

		/// <summary>
		/// Searches a range of elements in the sorted <i>MaterialFactoryList</i> for an element using the specified comparer and returns the zero-based index of the element.
		/// </summary>
		/// <param name="index">The starting index of the range to search.</param>
		/// <param name="count">The length of the range to search.</param>
		/// <param name="value">The object to locate.The value can be null.</param>
		/// <param name="comparer">The comparer to use when comparing elements.-or-null to use the default comparer, which is the implementation of the <i>Comparable</i> for the element type.</param>
		/// <returns>
		///     The zero-based index of <i>value</i>. If only the default comparer is used (null being passed as the argument): 
		/// if <i>value</i> is equal to one of the elements, the index of the element will be returned, otherwise a negative number which is the bitwise complement of (the index of the next element that is larger than <i>value</i> or, if there is no larger element, the bitwise
		/// complement of <i>Count</i>) is returned.
		/// </returns>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// <i>index</i> is less than zero-or- 
		/// <i>count</i> is less than zero.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <i>index</i> and <i>count</i> do not denote a valid range in the <i>MaterialFactoryList</i>.
		/// </exception>
		/// <exception cref="InvalidOperationException">
		/// null is passed as the <i>value</i> argument and the element type of the list does not implement <i>Comparable</i>.
		/// </exception>
		public int BinarySearch(int index,int count,IMaterialFactory value,IComparer comparer) 
		{
			if (index<0)
				throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1015_paraName_index,index,ResourceStrings.S_queue1015_args0060);
			if (count<0)
				throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1032_paraName_count,count,ResourceStrings.S_queue1015_args0060);
			// Because index and count are both non-negative here, this single check also covers
			// index beyond Count. Example: Count 5 with index 3 and count 3 fails, since 6 > 5.
			if (index+count>_data.Count)
				throw new ArgumentException(ResourceStrings.S_queue1032_args0164);
			return Array.BinarySearch(_data.Items,index,count,value,comparer);
		}

		/// <summary>
		/// Removes all elements from the <i>MaterialFactoryList</i>.
		/// </summary>
		public virtual void Clear() 
		{
			if (_data.Count==0)
				return;
			// The vacated slots are nulled so that the backing array no longer holds references to
			// removed factories.
			Array.Clear(_data.Items,0,_data.Count);
			_data.Count = 0;
		}

		/// <summary>
		/// Creates a shallow copy of the <i>MaterialFactoryList</i>. 
		/// </summary>
		/// <returns>A shallow copy of the <i>MaterialFactoryList</i>.</returns>
		public virtual object Clone()
		{
			// Allocates exactly Count slots, so the clone has no spare capacity. With Count zero
			// the constructor makes a zero-length array, which the first Add grows to
			// DefaultCapacity.
			MaterialFactoryList list = new MaterialFactoryList(_data.Count);
			Array.Copy(_data.Items,0,list._data.Items,0,_data.Count);
			list._data.Count = _data.Count;
			// The uniqueness flag is carried over directly. No check is needed because the source
			// already satisfied it.
			list._data.IsUnique = _data.IsUnique;
			return list;
		}

		/// <summary>
		/// Determines whether an element is in the <i>MaterialFactoryList</i>.
		/// </summary>
		/// <param name="value">The object to locate in the <i>MaterialFactoryList</i>. The value can be null.</param>
		/// <returns>True if <i>value</i> is found in the <i>MaterialFactoryList</i>; otherwise, false.</returns>
		public bool Contains(IMaterialFactory value) 
		{
			// Uses IndexOf, so the match is by reference and runs in linear time.
			return IndexOf(value) >= 0;
		}
		bool IList.Contains(object value) 
		{
			return Contains((IMaterialFactory)value);
		}

		/// <summary>
		/// Copies the entire <i>MaterialFactoryList</i> to a compatible one-dimensional array, 
		/// starting at the beginning of the target array. 
		/// </summary>
		/// <param name="array">Destination one-dimensional array. </param>
		/// <exception cref="BaseArgumentNullException">
		/// <i>array</i> is null.
		/// </exception>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// <i>arrayIndex</i> is less than zero.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <i>array</i> is multidimensional.-or-The number of elements in the source <i>MaterialFactoryList</i> is greater than the available space from arrayIndex to the end of the destination <i>array</i>.-or-Type &lt;MaterialFactoryList&gt;.Item cannot be cast automatically to the type of the destination <i>array</i>.
		/// </exception>
		public void CopyTo(IMaterialFactory[] array) 
		{
			((ICollection)this).CopyTo(array,0);
		}

		/// <summary>
		/// Copies the <i>MaterialFactoryList</i> or a range of it to a compatible one-dimensional array, 
		/// starting at the specified index of the target array. 
		/// </summary>
		/// <param name="array">Destination one-dimensional array. </param>
		/// <param name="arrayIndex">The zero-based relative index in <i>array</i> at which copying begins. </param>
		/// <exception cref="BaseArgumentNullException">
		/// <i>array</i> is null.
		/// </exception>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// <i>arrayIndex</i> is less than zero.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <i>array</i> is multidimensional.-or-The number of elements in the source <i>MaterialFactoryList</i> is greater than the available space from arrayIndex to the end of the destination <i>array</i>.-or-Type &lt;MaterialFactoryList&gt;.Item cannot be cast automatically to the type of the destination <i>array</i>.
		/// </exception>
		public void CopyTo(IMaterialFactory[] array,int arrayIndex) 
		{
			((ICollection)this).CopyTo(array,arrayIndex);
		}
		void ICollection.CopyTo(Array array,int arrayIndex) 
		{
			// Checks run before Array.Copy, so the library's own argument exceptions and messages
			// are used rather than the framework's.
			_data.CopyTest(array,arrayIndex);
			Array.Copy(_data.Items,0,array,arrayIndex,_data.Count);
		}

		/// <summary>
		/// Returns an enumerator that iterates through a collection.
		/// </summary>
		/// <returns>An <i>IMaterialFactoryEnumerator</i> that can be used to iterate through the <i>MaterialFactoryList</i> object.</returns>
		public IMaterialFactoryEnumerator GetEnumerator() 
		{
			return new Enumerator(_data);
		}
		IEnumerator IEnumerable.GetEnumerator() 
		{
			return (IEnumerator)GetEnumerator();
		}

		/// <summary>
		/// Searches for the specified object and returns the zero-based index of the first
		/// occurrence within the entire <i>MaterialFactoryList</i>. 
		/// </summary>
		/// <param name="value">Object to be located in the <i>MaterialFactoryList</i>. The value can be null.</param>
		/// <returns>
		/// The zero-based index of the first occurrence of <i>value</i> within the <i>MaterialFactoryList</i>, 
		/// if found; otherwise, –1.
		/// </returns>
		public int IndexOf(IMaterialFactory value) 
		{
			int count = _data.Count;
			IMaterialFactory[] items = _data.Items;
			// A null value is matched only against null slots. Other values are compared by
			// reference with ==, so an equal but distinct factory is not found.
			if (value==null)
			{
				for (int i=0;i<count;i++) 
					if (items[i]==null)
						return i;
				return -1;
			}
			for (int i=0;i<count;i++) 
				if (value==items[i])
					return i;
			return -1;
		}
		int IList.IndexOf(object value) 
		{
			return IndexOf((IMaterialFactory)value);
		}

		/// <summary>
		/// Inserts an element into the <i>MaterialFactoryList</i> at the specified index.
		/// </summary>
		/// <param name="index">Zero-based index at which <i>value</i> should be inserted.</param>
		/// <param name="value">Object to be inserted into the <i>MaterialFactoryList</i> .</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// <i>index</i> is less than zero-or- 
		/// <i>index</i> is greater than <i>Count</i>. 
		/// </exception>
		/// <exception cref="NotSupportedException">
		/// The caller attempts to add a duplicated element when <i>IsUnique</i> is <i>true</i>.
		/// </exception>
		public virtual void Insert(int index,IMaterialFactory value) 
		{
			int count = _data.Count;
			if (index<0)
				throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1015_paraName_index,index,ResourceStrings.S_queue1015_args0060);
			if (index>count)
				throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1015_paraName_index,index,ResourceStrings.S_queue1015_args0163);
			if (_data.IsUnique)
				EnsureUnique(value);
			// n is -1 when there is room, which skips the growth step. Otherwise it asks for
			// exactly one more slot than Count.
			int n = (count==_data.Items.Length)?(count+1):-1;
			if (n>0)
				_data.EnsureCapacity(n);
			// Shifts the tail right by one to open the slot. Inserting at index Count appends
			// without copying. Example: Count 4 with index 1 moves 3 elements.
			if (index<count)
				Array.Copy(_data.Items,index,_data.Items,index+1,count-index);
			_data.Items[index] = value;
			_data.Count++;
		}
		void IList.Insert(int index,object value) 
		{
			Insert(index,(IMaterialFactory)value);
		}

		/// <summary>
		/// Returns a <i>MaterialFactoryList</i> wrapper for the specified 
		/// <i>MaterialFactoryList</i>.
		/// </summary>
		/// <param name="collection">Object to wrap by <i>MaterialFactoryList</i> wrapper.</param>
		/// <returns><i>MaterialFactoryList</i> wrapper around <i>collection</i>.</returns>
		/// <exception cref="BaseArgumentNullException">
		/// <i>collection</i> is null.
		/// </exception>
		public static MaterialFactoryList ReadOnly(MaterialFactoryList collection)
		{
			if (collection == null)
				throw new BaseArgumentNullException(ResourceStrings.S_queue1015_paraName_collection);
			// Hands over the live Data, not a copy, so the wrapper always reflects the current
			// contents of collection.
			return new ReadOnlyMaterialFactoryList(collection._data);
		}

		/// <summary>
		/// Removes the first occurrence of the specified object from the <i>MaterialFactoryList</i>.
		/// </summary>
		/// <param name="value">
		/// The object to remove from the <i>MaterialFactoryList</i>. The value can be null.
		/// </param>
		public void Remove(IMaterialFactory value) 
		{
			int index = IndexOf(value);
			if (index >= 0)
				RemoveAt(index);
		}
		void IList.Remove(object value) 
		{
			Remove((IMaterialFactory)value);
		}

		/// <summary>
		/// Removes the element at the specified index of the <i>MaterialFactoryList</i>.
		/// </summary>
		/// <param name="index">Zero-based index of the element to remove.</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// <i>index</i> is less than zero.-or-
		/// <i>index</i> is equal to or greater than <i>Count</i>.
		/// </exception>
		public virtual void RemoveAt(int index) 
		{
			if (index<0)
				throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1015_paraName_index,index,ResourceStrings.S_queue1015_args0060);
			if (index>=_data.Count)
				throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1015_paraName_index,index,ResourceStrings.S_queue1015_args0059);
			// Count is reduced first, so size is the new Count and also the index of the slot that
			// becomes free after the shift.
			int size = --_data.Count;
			IMaterialFactory[] items = _data.Items;
			if (index<size)
				Array.Copy(items,index+1,items,index,size-index);
			// Clears the duplicated last slot left behind by the shift, so the removed reference
			// is not kept alive.
			items[size] = null;
		}

		/// <summary>
		/// Removes a range of elements from the <i>MaterialFactoryList</i>.
		/// </summary>
		/// <param name="index">Zero-based index of the element to remove.</param>
		/// <param name="count">The number of elements to remove.</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// <i>index</i> is less than zero-or- 
		/// <i>count</i> is less than zero.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <i>index</i> and <i>count</i> do not denote a valid range in the <i>MaterialFactoryList</i>.
		/// </exception>
		public virtual void RemoveRange(int index,int count) 
		{
			if (index<0)
				throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1015_paraName_index,index,ResourceStrings.S_queue1015_args0060);
			if (count<0)
				throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1032_paraName_count,count,ResourceStrings.S_queue1015_args0060);
			if (index+count>_data.Count)
				throw new ArgumentException(ResourceStrings.S_queue1032_args0164);
			if (count==0) 
				return;
			// After the subtraction, _data.Count is the new length. The tail from index+count is
			// shifted down onto index. Example: Count 10 with index 2 and count 3 moves 5
			// elements, then clears slots 7 to 9.
			_data.Count -= count;
			if (index<_data.Count)
				Array.Copy(_data.Items,index+count,_data.Items,index,_data.Count-index);
			// Nulls the now-unused slots at the end of the array so that they drop their
			// references.
			Array.Clear(_data.Items,_data.Count,count);
		}

		/// <summary>
		/// Reverses the order of the elements in the <i>MaterialFactoryList</i>.
		/// </summary>
		public virtual void Reverse() 
		{
			if (_data.Count>1)
				Array.Reverse(_data.Items,0,_data.Count);
		}

		/// <summary>
		/// Reverses the order of a range of elements in the <i>MaterialFactoryList</i>.
		/// </summary>
		/// <param name="index">Zero-based index of the element to remove.</param>
		/// <param name="count">The number of elements to remove.</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// <i>index</i> is less than zero-or- 
		/// <i>count</i> is less than zero.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <i>index</i> and <i>count</i> do not denote a valid range in the <i>MaterialFactoryList</i>.
		/// </exception>
		public virtual void Reverse(int index,int count) 
		{
			if (index<0)
				throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1015_paraName_index,index,ResourceStrings.S_queue1015_args0060);
			if (count<0)
				throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1032_paraName_count,count,ResourceStrings.S_queue1015_args0060);
			if (index+count>_data.Count)
				throw new ArgumentException(ResourceStrings.S_queue1032_args0164);
			// Ranges of zero or one element are left as they are, since reversing them would
			// change nothing.
			if (count>1 && _data.Count>1)
				Array.Reverse(_data.Items,index,count);
		}

		/// <summary>
		/// Sorts the elements in the <i>MaterialFactoryList</i> using the <see cref="System.Collections.IComparable.CompareTo"/> method 
		/// of each element.
		/// </summary>
		/// <exception cref="InvalidOperationException">
		/// The implementation of the <i>CompareTo</i> method for the element type fails. Or the element type does not implement the <i>CompareTo</i> method.
		/// </exception>
		public virtual void Sort() 
		{
			// Sorts only the used slots, using IComparable<IMaterialFactory>. Lists with fewer
			// than two elements are not passed to the sorter at all.
			if (_data.Count>1)
				Array.Sort<IMaterialFactory>(_data.Items,0,_data.Count);
		}

		/// <summary>
		/// Sorts the elements in the <i>MaterialFactoryList</i> using the specified comparer.
		/// </summary>
		/// <param name="comparer">The implementation to use when comparing elements, or a null reference (Nothing in Visual Basic) to use the default <see cref="System.Collections.IComparable.CompareTo"/> implementation of each element. </param>
		/// <exception cref="InvalidOperationException">
		/// One or both of the following conditions apply:  
		/// The implementation of the comparer fails.-or-comparer is null and the element type
		///  does not implement the <i>IComparable</i> interface.
		/// </exception>
		public virtual void Sort(IComparer comparer) 
		{
			if (_data.Count>1)
				Array.Sort(_data.Items,0,_data.Count,comparer);
		}

		/// <summary>
		/// Sorts the elements in a range of elements in the <i>MaterialFactoryList</i> using the 
		/// specified comparer.
		/// </summary>
		/// <param name="index">Starting index of the range to sort.</param>
		/// <param name="count">Length of the range to sort.</param>
		/// <param name="comparer">The implementation to use when comparing elements, or a null reference (Nothing in Visual Basic) to use the default <i>IComparable</i> implementation of each element. </param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// <i>index</i> is less than zero-or- 
		/// <i>count</i> is less than zero.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <i>index</i> and <i>count</i> do not specify a valid range in the <i>MaterialFactoryList</i>.
		/// </exception>
		/// <exception cref="InvalidOperationException">
		/// One or both of the following conditions apply:  
		/// The implementation of <i>comparer</i> causes run-time errors.-or-<i>comparer</i> is null and the element type
		/// does not implement the <i>IComparable</i> interface.
		/// </exception>
		public virtual void Sort(int index,int count,IComparer comparer) 
		{
			if (index<0)
				throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1015_paraName_index,index,ResourceStrings.S_queue1015_args0060);
			if (count<0)
				throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1032_paraName_count,count,ResourceStrings.S_queue1015_args0060);
			if (index+count>_data.Count)
				throw new ArgumentException(ResourceStrings.S_queue1032_args0164);
			if (count>1 && _data.Count>1)
				Array.Sort(_data.Items,index,count,comparer);
		}

		/// <summary>
		/// Copies the elements of the <i>MaterialFactoryList</i> to a new array.
		/// </summary>
		/// <returns>An array containing copies of the elements of the <i>MaterialFactoryList</i>. </returns>
		public IMaterialFactory[] ToArray() 
		{
			IMaterialFactory[] result = new IMaterialFactory[_data.Count];
			Array.Copy(_data.Items,result,_data.Count);
			return result;
		}

		/// <summary>
		/// Sets the capacity to the actual number of elements in the <i>MaterialFactoryList</i>.
		/// </summary>
		public virtual void TrimToSize() 
		{
			// Shrinks the array to Count. An empty list becomes DefaultCapacity slots rather than
			// zero, because of how SetCapacity treats zero.
			_data.SetCapacity(_data.Count);
		}

		#endregion

		#region Internal

		/// <summary>
		/// Shared tail of the public AddRange overloads and the copying constructors. It copies the
		/// first n slots of collection. When the list adds itself, collection still refers to the
		/// old array, which keeps its elements after EnsureCapacity swaps in a larger one.
		/// </summary>
		private void AddRange(IMaterialFactory[] collection,int n)
		{
			// Adding nothing returns at once, so no uniqueness checks run and the capacity does
			// not change.
			if (n == 0) 
				return;
			// Every element is checked against the current contents before anything is copied, so
			// a duplicate leaves the list unchanged.
			if (_data.IsUnique)
				for (int i=0;i<n;i++)
				{
					EnsureUnique(collection[i]);
					for (int j=0;j<i;j++)
						if (collection[i]==collection[j])
							throw new NotSupportedException(ResourceStrings.S_queue1032_args0168);
				}
			// Grows at most once for the whole range instead of once per element.
			if (_data.Count + n > _data.Items.Length)
				_data.EnsureCapacity(_data.Count + n);
			Array.Copy(collection,0,_data.Items,_data.Count,n);
			// Count is raised only after the copy, so the slots past the old Count are never seen
			// half-filled.
			_data.Count += n;
		}

		/// <summary>
		/// Walks back from the last element and fails when an earlier slot holds the same
		/// reference. This costs quadratic time and runs only when IsUnique is switched on.
		/// </summary>
		private void EnsureUnique()
		{
			IMaterialFactory[] items = _data.Items;
			// The loop stops at i>0 because the first element cannot have an earlier duplicate.
			// Lists of zero or one element always pass.
			for (int i=_data.Count-1;i>0;i--)
				if (IndexOf(items[i])<i)
					throw new InvalidOperationException(ResourceStrings.S_queue1033_args0169);
		}

		private void EnsureUnique(IMaterialFactory value)
		{
			if (IndexOf(value)>=0)
				throw new NotSupportedException(ResourceStrings.S_queue1032_args0168);
		}

		/// <summary>
		/// Used by the indexer setter. Finding the value at the slot being overwritten is allowed,
		/// so storing an element back into its own place does not count as a duplicate.
		/// </summary>
		private void EnsureUnique(IMaterialFactory value,int indexOfSetValue)
		{
			int index = IndexOf(value);
			if (index>=0 && index!=indexOfSetValue)
				throw new NotSupportedException(ResourceStrings.S_queue1032_args0168);
		}

		[NotObfuscateAttribute, Serializable]
		private sealed class Data
		{
			[NotObfuscateAttribute]
			public IMaterialFactory[] 			Items;
			[NotObfuscateAttribute]
			public int 							Count;
			[NotObfuscateAttribute]
			public bool 						IsUnique;
			[NotObfuscateAttribute]
			public const int 					DefaultCapacity = 16;
	
			public Data()
			{
			}

			/// <summary>
			/// Validates a copy destination before anything is written, so a failed check leaves
			/// the destination array untouched.
			/// </summary>
			public void CopyTest(Array collection,int startIndex)
			{
				if (collection == null) 
					throw new BaseArgumentNullException(ResourceStrings.S_queue1044_paraName_array);
				if (collection.Rank > 1)
					throw new ArgumentException(ResourceStrings.S_queue1183_args0178,ResourceStrings.S_queue1044_paraName_array);
				// Copying an empty list to index zero succeeds even for a zero-length destination
				// array, which the later index check would otherwise reject.
				if (startIndex==0 && Count==0) 
					return;
				if (startIndex<0)
					throw new BaseArgumentOutOfRangeException(ResourceStrings.S_queue1183_paraName_index,startIndex,ResourceStrings.S_queue1015_args0060);
				// A start index equal to the destination length is rejected once the list is not
				// empty, even though nothing would fit there anyway.
				if (startIndex>=collection.Length)
					throw new ArgumentException(ResourceStrings.S_queue1183_args0179,ResourceStrings.S_queue1183_paraName_index);
				// Written as a subtraction rather than startIndex+Count so that the sum cannot
				// overflow for large values. Example: a length of 10, a start of 7 and a count of
				// 4 fails, because 4 > 3.
				if (Count>collection.Length-startIndex)
					throw new ArgumentException(ResourceStrings.S_queue1183_args0180,ResourceStrings.S_queue1044_paraName_array);
			}

			/// <summary>
			/// Grows by doubling, or to DefaultCapacity when the array is empty, but never to less
			/// than n. Example: length 16 with n 17 gives 32; length 16 with n 40 gives 40; length
			/// 0 with n 1 gives 16.
			/// </summary>
			public void EnsureCapacity(int n)
			{
				int newLen = (Items.Length==0) ? DefaultCapacity : Items.Length * 2;
				if (newLen < n) 
					newLen = n;
				SetCapacity(newLen);
			}

			/// <summary>
			/// Replaces the backing array and copies only the first Count slots, so callers must
			/// never pass a length below Count. Capacity and TrimToSize are the public routes in,
			/// and Capacity checks this first.
			/// </summary>
			public void SetCapacity(int newLen)
			{
				if (newLen==Items.Length) 
					return;
				// A requested length of zero allocates DefaultCapacity slots instead, so trimming
				// an empty list leaves 16 slots rather than an empty array.
				if (newLen==0)
				{
					Items = new IMaterialFactory[DefaultCapacity];
					return;
				}
				IMaterialFactory[] newNodes = new IMaterialFactory[newLen];
				Array.Copy(Items, newNodes, Count);
				Items = newNodes;
			}
		}

		/// <summary>
		/// Fails fast when the list's Count changes during enumeration. Only the count is compared,
		/// so a replacement through the indexer or a sort is not detected.
		/// </summary>
		[Serializable]
		private sealed class Enumerator : IMaterialFactoryEnumerator, IEnumerator
		{
			private readonly Data _data;
			private int _count;
			private int _index;
	
			internal Enumerator(Data data)
			{
				_data  = data;
				// The count is captured here, and MoveNext compares against it on every step to
				// detect an Add or Remove that happened since.
				_count = data.Count;
				_index = -1;
			}
			
			public IMaterialFactory Current
			{
				get 
				{
					// Checked against the live Count, so Current throws both before the first
					// MoveNext and after enumeration has moved past the end.
					if  (_index < 0 || _index >= _data.Count) 
						throw new InvalidOperationException(ResourceStrings.S_queue1101_args0285);
					return _data.Items[_index];
				}
			}
			object IEnumerator.Current
			{
				get { return Current; }
			}
	
			public bool MoveNext()
			{
				if (_count != _data.Count) 
					throw new InvalidOperationException(ResourceStrings.S_queue1277_args0287);
				return ++_index < _count;
			}
			
			public void Reset()
			{
				// Reset accepts the list as it is now, so an enumerator that failed after a change
				// can be restarted.
				_count = _data.Count;
				_index = -1;
			}
		}

		/// <summary>
		/// A view that shares the wrapped list's Data instance. Changes made through the original
		/// list stay visible here, while every mutating member of this view throws
		/// NotSupportedException.
		/// </summary>
		private sealed class ReadOnlyMaterialFactoryList: MaterialFactoryList 
		{
			public ReadOnlyMaterialFactoryList(Data data)
				:base(data)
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
					throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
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
					throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
				}
			}

			public override IMaterialFactory this[int index] 
			{
				get 
				{
					return base[index];
				}
				set 
				{
					throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
				}
			}
	
			public override int Add(IMaterialFactory value)
			{
				throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
			}
			public override void AddRange(MaterialFactoryList collection) 
			{
				throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
			}
			public override void AddRange(IMaterialFactory[] array) 
			{
				throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
			}
			public override void Clear() 
			{
				throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
			}
			public override object Clone()
			{
				// The clone gets its own copy of the items and is wrapped again, so it stays
				// read-only without sharing storage with the source.
				return new ReadOnlyMaterialFactoryList(((MaterialFactoryList)base.Clone())._data);
			}
			public override void Insert(int index,IMaterialFactory value)
			{
				throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
			}
			public override void RemoveAt(int index) 
			{
				throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
			}
			public override void RemoveRange(int index, int count) 
			{
				throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
			}
			public override void Reverse() 
			{
				throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
			}
			public override void Reverse(int index, int count) 
			{
				throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
			}
			public override void Sort()
			{
				throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
			}
			public override void Sort(IComparer comparer) 
			{
				throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
			}
			public override void Sort(int index,int count,IComparer comparer) 
			{
				throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
			}
			public override void TrimToSize() 
			{
				throw new NotSupportedException(ResourceStrings.S_queue1115_args0182);
			}
		}

		#endregion
	}
}
