using System;
using System.Collections;
using System.Runtime.CompilerServices;
using Brivelin.CyAEC.Elements;
using Brivelin.PrilaZo;
using NineRays.Obfuscator;

namespace Brivelin.CyAEC.Collections
{
    /// <summary>
    /// Represents a strongly typed list of <see cref="IAECElement"/> objects that can be accessed by index. 
	/// Provides methods to search, sort, and manipulate lists.
    /// </summary>
	[Serializable]
    public class AECElementList : IAECElementList, IList, ICloneable
    {


		#region FIELDS
		/// <summary>
		/// Read-only wrappers share this same Data instance, so every change made through the
		/// owning list is visible through them. The field is readonly so that link can never be
		/// swapped.
		/// </summary>
		[NotObfuscate]
		private readonly Data _data;

		/// <summary>
		/// This constructor is used only by ReadOnlyAECElementList to wrap existing storage without
		/// copying it.
		/// </summary>
		private AECElementList(Data data)
		{
			_data = data;
		}
		#endregion


        #region CONSTRUCTORS
        /// <summary>
        /// Initializes a new instance of the <see cref="AECElementList"/> class 
        /// that is empty and has the default initial capacity.
        /// </summary>
        public AECElementList()
        {
            _data = new Data();
            _data.Items = new IAECElement[Data.DefaultCapacity];
        }


        /// <summary>
        /// Initializes a new instance of the <see cref="AECElementList"/> class 
        /// that is empty and has the specified initial capacity.
        /// </summary>
        /// <param name="capacity">The number of elements that the new list can initially store.</param>
        /// <exception cref="ArgumentOutOfRangeException"><em>capacity</em> is less than 0.</exception>
        public AECElementList(int capacity)
        {
            if (capacity < 0)
                throw new BaseArgumentOutOfRangeException("capacity", capacity,
                    "NonNegativeNumberRequiredException");

            _data = new Data();
            // A capacity of zero is allowed. The first Add then grows the array to
            // DefaultCapacity.
            _data.Items = new IAECElement[capacity];
        }


        /// <summary>
        /// Initializes a new instance of the <see cref="AECElementList"/> class 
        /// that contains elements copied from the specified collection and has 
        /// sufficient capacity to accommodate the number of elements copied.
        /// </summary>
        /// <param name="collection">The collection to copy elements from.</param>
        /// <exception cref="ArgumentNullException"><em>collection</em> is null.</exception>
        public AECElementList(AECElementList collection)
        {
            if (collection == null)
                throw new BaseArgumentNullException("collection");

            _data = new Data();
            _data.Items = new IAECElement[collection.Count];
            // The source's backing array is passed with its Count, so only its live elements are
            // copied. The new list starts with IsUnique false, so no duplicate check applies here.
            AddRange(collection._data.Items, collection.Count);
        }


		/// <summary>
        /// Initializes a new instance of the <see cref="AECElementList"/> class 
		/// that contains elements copied from the specified array and has 
        /// sufficient capacity to accommodate the number of elements copied.
		/// </summary>
		/// <param name="array">The array to copy elements from.</param>
        /// <exception cref="ArgumentNullException"><em>array</em> is null.</exception>
		public AECElementList(IAECElement[] array)
		{
			if (array == null)
                throw new BaseArgumentNullException("array");

            _data = new Data();
			// The capacity equals the array length exactly. An empty array gives capacity 0, and
			// the first Add then grows it to DefaultCapacity.
			_data.Items = new IAECElement[array.Length];
			AddRange(array, array.Length);
		}
        #endregion


        #region PROPERTIES
        /// <summary>
        /// Gets or sets the number of elements that the <see cref="AECElementList"/> can contain.
        /// </summary>
        /// <value>
        /// The number of elements that the <see cref="AECElementList"/> can contain.
        /// </value>
        /// <remarks>
        /// Capacity is the number of elements that the <see cref="AECElementList"/> can store before 
        /// resizing is required.<br/>
        /// Count is the number of elements that are actually in the <see cref="AECElementList"/>.
        /// </remarks>
        /// <exception cref="NotSupportedException">If this property is set on a read-only instance.</exception>
		/// <exception cref="ArgumentOutOfRangeException">Capacity is set to a value that is less than Count.</exception>
		/// <exception cref="OutOfMemoryException">There is not enough memory available on the system.</exception>
		public virtual int Capacity
		{
			get
			{
				return _data.Items.Length;
			}
			set
			{
				// Shrinking below Count would drop live elements, so it is refused. Setting the
				// value to 0 on an empty list gives DefaultCapacity through Resize.
				if (value < _data.Count)
					throw new BaseArgumentOutOfRangeException("Capacity", value,
                        "NewCapacityTooSmallException");

                _data.Resize(value);
			}
		}


		/// <summary>
        /// Gets the number of elements actually contained in the <see cref="AECElementList"/>.
		/// </summary>
        /// <value>
        /// The number of elements actually contained in the <see cref="AECElementList"/>.
        /// </value>
		public int Count
		{
			get
			{
				return _data.Count;
			}
		}


		/// <summary>
        /// Gets a value indicating whether a fixed size is imposed on the <see cref="AECElementList"/>.
		/// </summary>
        /// <value>Always <see langword="false"/> because <see cref="AECElementList"/> is resizable.</value>
		public virtual bool IsFixedSize
		{
			get
			{
				return false;
			}
		}


        /// <summary>
        ///  Gets a value indicating whether the <see cref="AECElementList"/> is specified as a read-only type.
        /// </summary>
        /// <value>
        /// <b>true</b> if the <see cref="AECElementList"/> is specified as a read-only type, otherwise <b>false</b>. 
        /// </value>
        /// <remarks>To create a read-only wrapper, use <see cref="ReadOnly"/> method.</remarks>
        public virtual bool IsReadOnly
        {
            get
            {
                return false;
            }
        }


        /// <summary>
        /// Gets a value indicating whether the <see cref="AECElementList"/> is synchronized (thread safe).
        /// </summary>
        /// <value>Always <see langword="false"/>.</value>
        public bool IsSynchronized
        {
            get
            {
                return false;
            }
        }


        /// <summary>
        /// Gets or sets a value indicating whether all items in the <see cref="AECElementList"/> are unique 
        /// and when new items are added, an exception is thrown if an identical item is already contained in the list.
        /// </summary>
        /// <value>
        /// Determines whether the <see cref="AECElementList"/> is unique. The default value is <see langword="false"/>.
        /// </value>
        /// <exception cref="NotSupportedException">
        /// Current items violate this rule. -or-
        /// Value is <see langword="true"/> and the <see cref="AECElementList"/> is read-only.
        /// </exception>
        /// <exception cref="InvalidOperationException">
        /// <see cref="IsUnique"/> is set to <see langword="true"/>, current items violate this rule. -or-
        /// <see cref="IsUnique"/> is set to <see langword="false"/> and current items violate this rule.
        /// </exception>
        public virtual bool IsUnique
        {
            get
            {
                return _data.IsUnique;
            }
            set
            {
                // Setting the same value again returns before Check, so a list that is already
                // unique is not rescanned.
                if (value == _data.IsUnique)
                    return;

                // Check runs before the flag is stored. If duplicates exist, the exception leaves
                // IsUnique false. Turning the rule off needs no check.
                if (value)
                    Check();
                _data.IsUnique = value;
            }
        }


		/// <summary>
        /// Gets or sets the element at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index of the element to get or set.</param>
        /// <value>
        /// The element at the specified index.
        /// </value>
		/// <exception cref="ArgumentOutOfRangeException">
		/// <paramref name="index"/> is less than zero<br/>-or-<br/>
		/// <paramref name="index"/> is equal to or greater than <see cref="Count"/>.
		/// </exception>
        /// <exception cref="NotSupportedException">
        /// <see cref="IsUnique"/> is <see langword="true"/> and current items violate this rule. -or-
        /// The property is set and the <see cref="AECElementList"/> is read-only.
        /// </exception>
        [IndexerName("Item")]
        public virtual IAECElement this[int index]
        {
            get
            {
                if (index < 0)
                    throw new BaseArgumentOutOfRangeException("index", index,
                        "NonNegativeNumberRequiredException");
                if (index >= _data.Count)
                    throw new BaseArgumentOutOfRangeException("index", index,
                        "ValidRangeIsFrom0ToCountMinus1Exception");
                return _data.Items[index];
            }
            set
            {
                if (index < 0)
                    throw new BaseArgumentOutOfRangeException("index", index,
                        "NonNegativeNumberRequiredException");
                if (index >= _data.Count)
                    throw new BaseArgumentOutOfRangeException("index", index,
                        "ValidRangeIsFrom0ToCountMinus1Exception");
                // The duplicate check runs before the write. On failure the slot keeps its old
                // value.
                if (_data.IsUnique)
                    Check(value, index);

                _data.Items[index] = value;
            }
        }



		/// <summary>
        /// Gets or sets the element at the specified index.
		/// </summary>
		object IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
                // The cast throws InvalidCastException for objects that are not IAECElement. A
                // null value casts without error.
                this[index] = (IAECElement)value;
			}
		}


        /// <summary>
        /// Gets an object that can be used to synchronize access to the <see cref="AECElementList"/>.
        /// </summary>
        /// <value>
        /// An object that can be used to synchronize access to the <see cref="AECElementList"/>.
        /// </value>
        /// <remarks>
        /// Retrieving the value of this property returns the internal data storage of the list,
        /// which is shared with read-only wrappers.
        /// </remarks>
        public object SyncRoot
        {
            get
            {
                // Returning the shared Data makes a list and all its read-only wrappers lock on
                // the same object.
                return _data;
            }
        }
        #endregion


        #region METHODS
        /// <summary>
        /// Adds an item to the end of the <see cref="AECElementList"/>.
        /// </summary>
        /// <param name="value">The item to be added to the end of the <see cref="AECElementList"/>. 
        /// The value can be a null reference (Nothing in Visual Basic).</param>
        /// <returns>The position into which the new element was inserted.</returns>
        /// <exception cref="NotSupportedException">
        /// The <see cref="AECElementList"/> is read-only. -or-
        /// According to <see cref="IsUnique"/> property, collection may not contain identical items.
        /// </exception>
        public virtual int Add(IAECElement value)
		{
			// The uniqueness check runs before any capacity change or write, so a rejected value
			// leaves the list untouched.
			if (_data.IsUnique)
				Check(value);
			int count = _data.Count;
			if (count == _data.Items.Length)
                _data.EnsureCapacity(count + 1);
			_data.Items[count] = value;
            // The post-increment returns the index the value was written to, which is the old
            // Count.
            return _data.Count++;
		}


        /// <summary>
        /// Adds an item to the end of the <see cref="AECElementList"/>.
        /// </summary>
        /// <param name="value">The <see cref="Object"/> to be added to the end of the <see cref="AECElementList"/>. 
        /// The value can be a null reference (Nothing in Visual Basic).</param>
        /// <returns>The position into which the new element was inserted.</returns>
        /// <exception cref="InvalidCastException">
        /// <em>value</em> is a null reference (Nothing in Visual Basic) or <em>value</em> is not an <see cref="IAECElement"/></exception>
        /// <exception cref="NotSupportedException">
        /// The <see cref="IAECElementList"/> is read-only. -or-
        /// According to <see cref="IsUnique"/> property, collection may not contain identical items.
        /// </exception>
        int IList.Add(object value)
		{
			return Add((IAECElement)value);
		}


		/// <summary>
		/// Adds the elements of an <see cref="AECElementList"/> to the end of the <see cref="AECElementList"/>.
		/// </summary>
		/// <param name="collection">The <see cref="AECElementList"/> whose 
        /// elements should be added to the end of the <see cref="AECElementList"/>. 
		/// The collection itself cannot be null, but it can contain elements that are null.</param>
        /// <exception cref="NotSupportedException">
        /// The <see cref="AECElementList"/> is read-only. -or-
        /// According to <see cref="IsUnique"/> property, collection may not contain identical items.
        /// </exception>
        /// <exception cref="ArgumentNullException"><em>collection</em> is null.</exception>
        public virtual void AddRange(AECElementList collection)
		{
			if (collection == null)
                throw new BaseArgumentNullException("collection");

			AddRange(collection._data.Items, collection.Count);
		}


		/// <summary>
        /// Adds the elements of an array to the end of the <see cref="AECElementList"/>.
		/// </summary>
		/// <param name="array">The array whose elements should be added to the end of the <see cref="AECElementList"/>. 
		/// The array itself cannot be null, but it can contain elements that are null.</param>
        /// <exception cref="NotSupportedException">
        /// The <see cref="AECElementList"/> is read-only. -or-
        /// According to <see cref="IsUnique"/> property, collection may not contain identical items.
        /// </exception>
        /// <exception cref="ArgumentNullException"><em>collection</em> is null.</exception>
		public virtual void AddRange(IAECElement[] array)
		{
			if (array == null)
                throw new BaseArgumentNullException("array");

			AddRange(array, array.Length);
		}


        /// <summary>
        /// Searches the entire sorted <see cref="AECElementList"/> for an element 
        /// using the specified comparer and returns the zero-based index of the element.
        /// </summary>
        /// <param name="value">The object to locate. The value can be a null reference (Nothing in Visual Basic).</param>
        /// <param name="comparer">
        /// The <see cref="IComparer"/> implementation to use when comparing elements.
        /// <br/>-or-<br/>
        /// A null reference (Nothing in Visual Basic) to use the default comparer that is the 
        /// <see cref="IAECElement.CompareTo"/> method of each element.</param>
        /// <returns>The zero-based index of value in the sorted <see cref="AECElementList"/>, if value is found; 
        /// otherwise, a negative number that is the bitwise complement of the index of the next element that 
        /// is larger than value or, if there is no larger element, the bitwise complement of <see cref="Count"/>.</returns>
        /// <exception cref="InvalidOperationException">
        /// <em>comparer</em> is a null reference (Nothing in Visual Basic), 
        /// and value is neither a null reference (Nothing in Visual Basic), nor implements the <see cref="IComparable"/> interface. -or-
        /// <em>comparer</em> is a null reference (Nothing in Visual Basic) and the elements of <see cref="AECElementList"/>
        /// do not implement the <see cref="IComparable"/> interface.
        /// </exception>
        /// <remarks>
        /// The <see cref="AECElementList"/> must already be sorted according to the comparer implementation; 
        /// otherwise, the result is incorrect. <p/> 
        /// <see cref="IAECElement.CompareTo"/> method is used to determine 
        /// the sort order of elements in <see cref="AECElementList"/>.
        /// </remarks>
        /// <seealso cref="IAECElement.CompareTo"/>
		public int BinarySearch(IAECElement value, IComparer comparer)
		{

			// The search is limited to the live range 0 to Count. Slots past Count are unused and
			// would distort the result.
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}


        /// <summary>
        /// Searches a range of elements in the sorted <see cref="AECElementList"/> for an element using 
        /// the specified comparer and returns the zero-based index of that element.
        /// </summary>
        /// <param name="index">The zero-based starting index of the range to search.</param>
        /// <param name="count">The length of the range to search.</param>
        /// <param name="value">The object to locate. The value can be a null reference (Nothing in Visual Basic).</param>
        /// <param name="comparer">
        /// The <see cref="IComparer"/> implementation to use when comparing elements.
        /// <br/>-or-<br/>
        /// A null reference (Nothing in Visual Basic) to use the default comparer that is the 
        /// <see cref="IAECElement.CompareTo"/> method of each element.</param>
        /// <returns>
        /// The zero-based index of value in the sorted <see cref="AECElementList"/>, 
        /// if value is found; otherwise, a negative number that is the bitwise complement 
        /// of the index of the next element that is larger than value or, if there is no larger element, 
        /// the bitwise complement of (<em>index</em> + <em>count</em>).
        /// </returns>
        /// <exception cref="InvalidOperationException">
        /// <em>comparer</em> is a null reference (Nothing in Visual Basic), 
        /// and value is neither a null reference (Nothing in Visual Basic), nor implements the <see cref="IComparable"/> interface. -or-
        /// <em>comparer</em> is a null reference (Nothing in Visual Basic) and the elements of <see cref="AECElementList"/>
        /// do not implement the <see cref="IComparable"/> interface.
        /// </exception>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <em>index</em> is less than zero.<br/>-or-<br/>
        /// <em>count</em> is less than zero.
        /// </exception>
        /// <exception cref="ArgumentException"><em>index</em> and <em>count</em> do not denote a valid range of elements in the <see cref="AECElementList"/>.</exception>
        /// <remarks>
        /// The <see cref="AECElementList"/> must already be sorted according to the <em>comparer</em> implementation; 
        /// otherwise, the result is incorrect.<br/>
        /// If <em>comparer</em> is not null, the elements of the <see cref="AECElementList"/> 
        /// are compared to value using the specified <see cref="IComparer"/> implementation. <br/>
        /// If <em>comparer</em> is null, the elements of the <see cref="AECElementList"/> 
        /// are compared to value using the <see cref="IAECElement.CompareTo"/> method 
        /// which must be implemented by every element.
        /// </remarks>
        /// <seealso cref="IAECElement.CompareTo"/>
        public int BinarySearch(int index, int count, IAECElement value, IComparer comparer)
        {
            if (index < 0)
                throw new BaseArgumentOutOfRangeException("index", index,
                    "NonNegativeNumberRequiredException");
            if (count < 0)
                throw new BaseArgumentOutOfRangeException("count", count,
                    "NonNegativeNumberRequiredException");
            // Both values are already known to be non-negative here, so this alone decides whether
            // the range lies within Count.
            if (index + count > _data.Count)
                throw new ArgumentException("OffsetAndLengthOutOfBounds");

            // For a value that is not found, the result is the bitwise complement of the insertion
            // point. For example, -3 means the value belongs at index 2.
            return Array.BinarySearch(_data.Items, index, count, value, comparer);
        }


        /// <summary>
        /// Clears the contents of the <see cref="AECElementList"/>.
        /// </summary>
        /// <exception cref="NotSupportedException">The <see cref="AECElementList"/> is read-only.</exception>
        /// <remarks>
        ///  The current number of elements in the <see cref="AECElementList"/> is set to zero. 
        ///  The <see cref="Capacity"/> and <see cref="TrimToSize"/> methods can be used to reduce the size of the array.
        /// </remarks>
        public virtual void Clear()
		{
			int count = _data.Count;
			// An empty list returns without touching the array.
			if (count == 0)
				return;
			// Only the live slots are cleared, which releases their references. Capacity is kept
			// for reuse.
			Array.Clear(_data.Items, 0, count);
			_data.Count = 0;
		}


		/// <summary>
        /// Creates a shallow copy of the <see cref="AECElementList"/>.
		/// </summary>
        /// <returns>
        /// A shallow copy of the <see cref="AECElementList"/>.
        /// </returns>
        public virtual object Clone()
		{
            // copy to new list and set IsUnique - to avoid Check procedures
            AECElementList list = new AECElementList(_data.Count);
            // The storage is copied directly, and IsUnique is set afterwards, so the copy skips
            // the uniqueness scan. The source already satisfies the rule.
            Array.Copy(_data.Items, 0, list._data.Items, 0, _data.Count);
            list._data.Count = _data.Count;
            list._data.IsUnique = _data.IsUnique;
            return list;
		}


		/// <summary>
        /// Determines whether an element is in the <see cref="AECElementList"/>.
		/// </summary>
        /// <param name="value">The object to locate in the <see cref="AECElementList"/>. 
		/// The value can be a null reference (Nothing in Visual Basic).</param>
        /// <returns><b>true</b> if value is found in the <see cref="AECElementList"/>; otherwise, <b>false</b>.</returns>
        /// <remarks>
        /// This method determines equality by reference.
        /// </remarks>
        public bool Contains(IAECElement value)
		{
			return IndexOf(value) >= 0;
		}


        /// <summary>
        /// Determines whether an element is in the <see cref="AECElementList"/>.
        /// </summary>
        /// <param name="value">The <see cref="Object"/> to locate in the <see cref="AECElementList"/>. 
        /// The value can be a null reference (Nothing in Visual Basic).</param>
        /// <returns><b>true</b> if value is found in the <see cref="AECElementList"/>; otherwise, <b>false</b>.</returns>
        /// <exception cref="InvalidCastException">
        /// <em>value</em> is a null reference (Nothing in Visual Basic) or <em>value</em> is not an <see cref="IAECElement"/></exception>
        bool IList.Contains(object value)
        {
			return Contains((IAECElement)value);
		}


        /// <summary>
        /// Copies the entire <see cref="AECElementList"/> to a compatible one-dimensional 
        /// array, starting at the beginning of the target array.
        /// </summary>
        /// <param name="array">
        /// The one-dimensional array that is the destination of the elements copied from 
        /// <see cref="IAECElementList"/>. The array must have zero-based indexing.
        /// </param>
        /// <remarks>
        /// <b>CopyTo</b> does not perform type conversion. The type of the source elements 
        /// in the <see cref="AECElementList"/> must be assignable to the type of the destination array. 
        /// </remarks>
        /// <exception cref="ArgumentNullException"><em>array</em> is a null reference (Nothing in Visual Basic).</exception>
        public void CopyTo(IAECElement[] array)
		{
			((ICollection)this).CopyTo(array, 0);
		}


		/// <summary>
        /// Copies the entire <see cref="AECElementList"/> to a compatible one-dimensional array, 
        /// starting at the specified index of the target array.
		/// </summary>
		/// <param name="array">
        /// The one-dimensional array that is the destination of the elements copied from 
        /// <see cref="IAECElementList"/>. The array must have zero-based indexing.</param>
        /// <param name="arrayIndex">
        /// The zero-based index in array at which copying begins.</param>
        /// <exception cref="ArgumentNullException"><em>array</em> is a null reference (Nothing in Visual Basic).</exception>
        /// <exception cref="ArgumentOutOfRangeException"><em>arrayIndex</em> is less than zero.</exception>
        /// <exception cref="ArgumentException">
        /// <em>array</em> is multidimensional.<br/>-or-<br/>
        /// <em>arrayIndex</em> is equal to or greater than the length of <em>array</em>.<br/>-or-<br/>
        /// The number of elements in the source <see cref="AECElementList"/>  is greater than the available space 
        /// from <em>arrayIndex</em> to the end of the destination <em>array</em>. -or-
        /// Type <see cref="IAECElement"/> cannot be cast automatically to the type of the destination <em>array</em>.
        /// </exception>
        /// <remarks>
        /// <b>CopyTo</b> does not perform type conversion. The type of the source elements 
        /// in the <see cref="AECElementList"/> must be assignable to the type of the destination element.
        /// </remarks>
        public void CopyTo(IAECElement[] array, int arrayIndex)
		{
			((ICollection)this).CopyTo(array, arrayIndex);
		}


        /// <summary>
        /// Copies the <see cref="AECElementList"/> to a compatible one-dimensional array, 
        /// starting at the specified index of the target array.
        /// </summary>
        /// <param name="array">
        /// The one-dimensional array that is the destination of the elements copied from 
        /// <see cref="IAECElementList"/>. The array must have zero-based indexing. The array can be 
        /// of any type, because the current <see cref="AECElementList"/> can contain elements 
        /// of any type derived from <see cref="IAECElement"/>.
        /// </param>
        /// <param name="arrayIndex">
        /// The zero-based index in array at which copying begins.</param>
        /// <exception cref="ArgumentNullException"><em>array</em> is a null reference (Nothing in Visual Basic).</exception>
        /// <exception cref="ArgumentOutOfRangeException"><em>arrayIndex</em> is less than zero.</exception>
        /// <exception cref="ArgumentException">
        /// <em>array</em> is multidimensional.<br/>-or-<br/>
        /// <em>arrayIndex</em> is equal to or greater than the length of <em>array</em>.<br/>-or-<br/>
        /// The number of elements in the source <see cref="AECElementList"/>  is greater than the available space 
        /// from <em>arrayIndex</em> to the end of the destination <em>array</em>. -or-
        /// Type <see cref="IAECElement"/> cannot be cast automatically to the type of the destination <em>array</em>.
        /// </exception>
        void ICollection.CopyTo(Array array, int arrayIndex)
        {
            // Validation comes first, so a failed check copies nothing into the target.
            _data.TestCopyTo(array, arrayIndex);
            Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
        }


		/// <summary>
        /// Returns an <see cref="IAECElementEnumerator"/> for the <see cref="AECElementList"/>.
        /// </summary>
        /// <returns>An <see cref="IAECElementEnumerator"/> for the <see cref="AECElementList"/>.</returns>
        /// <remarks>
        /// If <em>index</em> changes while the iterator is moving, the iterator is 
        /// invalidated and an exception can be thrown.
        /// </remarks>
        /// <seealso cref="IAECElementEnumerator"/>
        public IAECElementEnumerator GetEnumerator()
        {
            // non-associative enumerator
            return new Enumerator(_data);
		}


        /// <summary>
        /// Returns an <see cref="IEnumerator"/> for the <see cref="AECElementList"/>.
        /// </summary>
        /// <returns>An <see cref="IEnumerator"/> for the <see cref="AECElementList"/>.</returns>
        /// <remarks>
        /// If <em>index</em> changes while the iterator is moving, the iterator is 
        /// invalidated and an exception can be thrown.
        /// </remarks>
        /// <seealso cref="GetEnumerator"/>
        IEnumerator IEnumerable.GetEnumerator()
        {
            // The cast succeeds because Enumerator implements IEnumerator.
            return (IEnumerator)GetEnumerator();
		}


		/// <summary>
        /// Searches for the specified object and returns the zero-based index of the 
        /// first occurrence within the entire <see cref="AECElementList"/>.
		/// </summary>
        /// <param name="value">The item to locate in the <see cref="AECElementList"/>. 
		/// The value can be a null reference (Nothing in Visual Basic).</param>
        /// <returns>The zero-based index of the first occurrence of value within the entire <see cref="AECElementList"/>, 
		/// if found; otherwise, -1.</returns>
		/// <remarks>
        /// This method determines equality by reference.
		/// </remarks>
		public int IndexOf(IAECElement value)
		{
			int count = _data.Count;
			IAECElement[] items = _data.Items;
			// Null is matched by a null test because ReferenceEquals is not used for it. Other
			// values match only the identical object, never an equal copy.
			if (value == null)
			{
				for (int i = 0; i < count; i++)
				{
					if (items[i] == null)
						return i;
				}
				return -1;
			}

            for (int i = 0; i < count; i++)
			{
				if (ReferenceEquals(value, items[i]))
					return i;
			}
			return -1;
		}


		/// <summary>
        /// Searches for the specified object and returns the zero-based index of the first occurrence 
        /// within the entire <see cref="AECElementList"/>.
		/// </summary>
        /// <param name="value">The <see cref="Object"/> to locate in the <see cref="AECElementList"/>. 
		/// The value can be a null reference (Nothing in Visual Basic).</param>
        /// <returns>
        /// The zero-based index of the first occurrence of <em>value</em> within the entire <see cref="AECElementList"/>, 
        /// if found; otherwise, -1.
        /// </returns>
        /// <exception cref="InvalidCastException">
        /// <em>value</em> is a null reference (Nothing in Visual Basic) or <em>value</em> is not an <see cref="IAECElement"/></exception>
        int IList.IndexOf(object value)
        {
            return IndexOf((IAECElement)value);
		}


        /// <summary>
        /// Inserts an element into the <see cref="AECElementList"/> at the specified index.
        /// </summary>
        /// <param name="index">The zero-based index at which value should be inserted.</param>
        /// <param name="value">The <see cref="IAECElement"/> to insert. 
        /// The value can be a null reference (Nothing in Visual Basic).</param>
        /// <remarks>
        /// According to the <see cref="IsUnique"/> property, the collection may not 
        /// contain copies of the same element.
        /// </remarks>
        /// <exception cref="NotSupportedException">
        /// The <see cref="AECElementList"/> is read-only. -or-<br/>
        /// The <see cref="AECElementList"/> is unique. The item already belongs to the <see cref="AECElementList"/>.
        /// </exception>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <em>index</em> is less than zero.<br/>-or-<br/>
        /// <em>index</em> is greater than <see cref="Count"/>.
        /// </exception>
        public virtual void Insert(int index, IAECElement value)
        {
            int count = _data.Count;
            if (index < 0)
                throw new BaseArgumentOutOfRangeException("index", index,
                    "NonNegativeNumberRequiredException");
            if (index > count)
                throw new BaseArgumentOutOfRangeException("index", index, 
                    "IndexExceedsCountException");
            // The duplicate check happens after the index checks but before the shift, so every
            // failure leaves the list unchanged.
            if (_data.IsUnique)
                Check(value);

            if (count == _data.Items.Length)
                _data.EnsureCapacity(count + 1);

            // Elements from index onward are shifted right by one to open the slot. Inserting at
            // index equal to Count is an append and needs no shift. Array.Copy handles the
            // overlapping source and destination correctly.
            if (index < count)
            {
                Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
            }

            _data.Items[index] = value;
            _data.Count++;
        }


        /// <summary>
        /// Inserts an element into the <see cref="AECElementList"/> at the specified index.
        /// </summary>
        /// <param name="index">The zero-based index at which value should be inserted.</param>
        /// <param name="value">The <see cref="Object"/> to insert. 
        /// The value can be a null reference (Nothing in Visual Basic).</param>
        /// <remarks>
        /// According to the <see cref="IsUnique"/> property, the collection may not 
        /// contain copies of the same element.
        /// </remarks>
        /// <exception cref="InvalidCastException"><em>value</em> is not an <see cref="IAECElement"/>.</exception>
        /// <exception cref="NotSupportedException">
        /// The <see cref="AECElementList"/> is read-only. -or-<br/>
        /// The <see cref="AECElementList"/> is unique. The item already belongs to the <see cref="AECElementList"/>.
        /// </exception>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <em>index</em> is less than zero.<br/>-or-<br/>
        /// <em>index</em> is greater than <see cref="Count"/>.
        /// </exception>
        void IList.Insert(int index, object value)
        {
			Insert(index, (IAECElement)value);
		}


        /// <summary>
        /// Returns the read-only <see cref="AECElementList"/> wrapper for the given <see cref="AECElementList"/>.
        /// </summary>
        /// <param name="collection">The <see cref="AECElementList"/> to wrap.</param>
        /// <returns>
        /// A read-only <see cref="AECElementList"/> wrapper around collection.
        /// </returns>
        /// <exception cref="ArgumentNullException"><em>collection</em> is null.</exception>
        public static AECElementList ReadOnly(AECElementList collection)
        {
            if (collection == null)
                throw new BaseArgumentNullException("collection");

            // The wrapper shares the storage instead of copying it, so it always reflects the
            // current contents of collection.
            return new ReadOnlyAECElementList(collection._data);
        }


        /// <summary>
        /// Removes the first occurrence of a specific object from the <see cref="AECElementList"/>.
        /// </summary>
        /// <param name="value">The <see cref="IAECElement"/> to remove from the <see cref="AECElementList"/>.
        /// The value can be a null reference (Nothing in Visual Basic).</param>
        /// <exception cref="NotSupportedException">
        /// The <see cref="AECElementList"/> is read-only.
        /// </exception>
        /// <remarks>
        /// This method determines equality by reference.
        /// </remarks>
        public void Remove(IAECElement value)
        {
            int index = IndexOf(value);
            if (index >= 0)
                RemoveAt(index);
		}


		/// <summary>
        /// Removes the first occurrence of a specific object from the <see cref="AECElementList"/>.
		/// </summary>
        /// <param name="value">The <see cref="Object"/> to remove from the <see cref="AECElementList"/>.
		/// The value can be a null reference (Nothing in Visual Basic).</param>
        /// <exception cref="InvalidCastException"><em>value</em> is not an <see cref="IAECElement"/>.</exception>
        /// <exception cref="NotSupportedException">
        /// The <see cref="AECElementList"/> is read-only.
        /// </exception>
        void IList.Remove(object value)
		{
			Remove((IAECElement)value);
		}


        /// <summary>
        /// Removes the element at the specified <em>index</em> of the <see cref="AECElementList"/>.
        /// </summary>
        /// <param name="index">The zero-based index of the element to remove.</param>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <em>index</em> is equal to or greater than  <see cref="Count"/>.<br/>-or-<br/>
        /// <em>index</em> is less than zero.
        /// </exception>
        /// <exception cref="NotSupportedException"><see cref="AECElementList"/> is read-only.</exception>
		public virtual void RemoveAt(int index)
		{
			if (index < 0)
                throw new BaseArgumentOutOfRangeException("index", index,
                    "NonNegativeNumberRequiredException");
			if (index >= _data.Count)
                throw new BaseArgumentOutOfRangeException("index", index, 
                    "ValidRangeIsFrom0ToCountMinus1Exception");

            // Count is decremented first, so count now names the last valid slot after removal.
            // For example, removing index 1 from 4 items copies items 2 and 3 down to slots 1 and
            // 2, then clears slot 3.
            int count = --_data.Count;
            IAECElement[] a = _data.Items;
            if (index < count)
                Array.Copy(a, index + 1, a, index, count - index);
            // The vacated last slot is cleared so the array does not keep a reference to the
            // removed element.
            a[count] = default(IAECElement);
		}


        /// <summary>
        /// Removes a range of elements from the <see cref="AECElementList"/>.
        /// </summary>
        /// <param name="index">The zero-based starting index of the range of elements to remove.</param>
        /// <param name="count">The number of elements to remove.</param>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <em>index</em> is less than zero.<br/>-or-<br/>
        /// <em>count</em> is less than zero.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <em>index</em> and <em>count</em> do not denote a valid range of elements in the <see cref="AECElementList"/>.
        /// </exception>
        /// <exception cref="NotSupportedException"><see cref="AECElementList"/> is read-only.</exception>
        public virtual void RemoveRange(int index, int count)
		{
			if (index < 0)
                throw new BaseArgumentOutOfRangeException("index", index,
                    "NonNegativeNumberRequiredException");
			if (count < 0)
                throw new BaseArgumentOutOfRangeException("count", count, 
                    "NonNegativeNumberRequiredException");
			if (index + count > _data.Count)
                throw new ArgumentException("OffsetAndLengthOutOfBounds");
			if (count == 0)
				return;

            // Count is reduced first, so the tail length is the new Count minus index. For
            // example, removing 2 items at index 1 from 6 moves items 3 to 5 into slots 1 to 3,
            // then clears slots 4 and 5.
            _data.Count -= count;
			if (index < _data.Count)
			{
                Array.Copy(_data.Items, index + count, 
				    _data.Items, index, _data.Count - index);
			}
			// The freed slots at the end are cleared so they hold no stale references.
			Array.Clear(_data.Items, _data.Count, count);
		}


        /// <summary>
        /// Reverses the order of the elements in the entire <see cref="AECElementList"/>.
        /// </summary>
        /// <exception cref="NotSupportedException"><see cref="AECElementList"/> is read-only.</exception>
        public virtual void Reverse()
		{
			if (_data.Count > 1)
				Array.Reverse(_data.Items, 0, _data.Count);
		}


        /// <summary>
        /// Reverses the order of the elements in the specified range.
        /// </summary>
        /// <param name="index">The zero-based starting index of the range of elements to reverse.</param>
        /// <param name="count">The number of elements in the range to reverse.</param>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <em>index</em> is less than zero.<br/>-or-<br/>
        /// <em>count</em> is less than zero.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <em>index</em> and <em>count</em> do not denote a valid range of elements in the <see cref="AECElementList"/>.
        /// </exception>
        /// <exception cref="NotSupportedException"><see cref="AECElementList"/> is read-only.</exception>
        public virtual void Reverse(int index, int count)
		{
			if (index < 0)
                throw new BaseArgumentOutOfRangeException("index", index,
                    "NonNegativeNumberRequiredException");
			if (count < 0)
                throw new BaseArgumentOutOfRangeException("count", count,
                    "NonNegativeNumberRequiredException");
			if (index + count > _data.Count)
                throw new ArgumentException("OffsetAndLengthOutOfBounds");
            // Ranges of zero or one element are already in order and are skipped.
            if (count > 1 && _data.Count > 1)
                Array.Reverse(_data.Items, index, count);
		}


        /// <summary>
        /// Sorts the elements in the entire <see cref="AECElementList"/> 
        /// using their implementation of the <see cref="IAECElement.CompareTo"/> method.
        /// </summary>
        /// <exception cref="InvalidOperationException">The elements in the list do not implement the <see cref="IComparable"/> interface.</exception>
        /// <exception cref="NotSupportedException"><see cref="AECElementList"/> is read-only.</exception>
        /// <remarks>
        /// <p/><see cref="IAECElement.CompareTo"/> method is used to determine 
        /// the sort order of elements in <see cref="AECElementList"/>.
        /// </remarks>
        /// <seealso cref="IAECElement.CompareTo"/>
        public virtual void Sort()
		{
			// A list of zero or one element is already sorted, so the comparer is never called for
			// it.
			if (_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count);
		}


        /// <summary>
        /// Sorts the elements in the entire <see cref="AECElementList"/> using the specified <see cref="IComparer"/>.
        /// </summary>
        /// <param name="comparer">
        /// The <see cref="IComparer"/> implementation to use when comparing elements, or a null 
        /// reference (Nothing in Visual Basic) to use the <see cref="IAECElement.CompareTo"/> method 
        /// of each element.
        /// </param>
        /// <exception cref="InvalidOperationException">
        /// <em>comparer</em> is a null reference (Nothing in Visual Basic) 
        /// and the elements in the list do not implement the <see cref="IComparable"/> interface.
        /// </exception>
        /// <exception cref="NotSupportedException"><see cref="AECElementList"/> is read-only.</exception>
        /// <remarks>
        /// <see cref="IAECElement.CompareTo"/> method is used to determine 
        /// the sort order of elements in <see cref="AECElementList"/>.
        /// </remarks>
        /// <seealso cref="IAECElement.CompareTo"/>
        public virtual void Sort(IComparer comparer)
		{
			if (_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count, comparer);
		}


        /// <summary>
        /// Sorts the elements in a range of elements in <see cref="AECElementList"/> using the specified comparer.
        /// </summary>
        /// <param name="index">The zero-based starting index of the range to sort.</param>
        /// <param name="count">The length of the range to sort.</param>
        /// <param name="comparer">
        /// The <see cref="IComparer"/> implementation to use when comparing elements, or a null 
        /// reference (Nothing in Visual Basic) to use the <see cref="IAECElement.CompareTo"/> method 
        /// of each element.
        /// </param>
        /// <exception cref="ArgumentOutOfRangeException">
        /// <em>index</em> is less than zero.<br/>-or-<br/>
        /// <em>count</em> is less than zero.
        /// </exception>
        /// <exception cref="ArgumentException">
        /// <em>index</em> and <em>count</em> do not specify a valid range in <see cref="AECElementList"/>.
        /// </exception>
        /// <exception cref="InvalidOperationException">
        /// <em>comparer</em> is a null reference (Nothing in Visual Basic) 
        /// and the elements in the list do not implement the <see cref="IComparable"/> interface.
        /// </exception>
        /// <exception cref="NotSupportedException"><see cref="AECElementList"/> is read-only.</exception>
        /// <remarks>
        /// <see cref="IAECElement.CompareTo"/> method is used to determine 
        /// the sort order of elements in <see cref="AECElementList"/>.
        /// </remarks>
        /// <seealso cref="IAECElement.CompareTo"/>
        public virtual void Sort(int index, int count, IComparer comparer)
		{
			if (index < 0)
                throw new BaseArgumentOutOfRangeException("index", index,
                    "NonNegativeNumberRequiredException");
			if (count < 0)
                throw new BaseArgumentOutOfRangeException("count", count,
                    "NonNegativeNumberRequiredException");
			if (index + count > _data.Count)
                throw new ArgumentException("OffsetAndLengthOutOfBounds");
            // Sorting a range of zero or one element is skipped, so no comparer is ever called for
            // it.
            if (count > 1 && _data.Count > 1)
                Array.Sort(_data.Items, index, count, comparer);
		}


		/// <summary>
		/// Copies the elements of the <see cref="AECElementList"/> to a new array.
		/// </summary>
        /// <returns>An array containing copies of the elements of the <see cref="AECElementList"/>.</returns>
        /// <remarks>
        /// If the <see cref="AECElementList"/> is empty, this method returns an empty array 
        /// (that is, Array.Length returns 0). 
        /// </remarks>
        public IAECElement[] ToArray()
		{
			IAECElement[] array = new IAECElement[_data.Count];
			// Only the live elements are copied. For an empty list this yields an array of length
			// 0.
			Array.Copy(_data.Items, array, _data.Count);
            return array;
		}


        /// <summary>
        /// Sets the capacity to the actual number of elements.
        /// </summary>
        /// <exception cref="NotSupportedException"><see cref="AECElementList"/> is read-only.</exception>
        /// <remarks>
        ///  This method can be used to minimize a <see cref="AECElementList"/>'s memory overhead 
        ///  if no new elements will be added to the list.<br/>
        ///  To reset a capacity of the <see cref="AECElementList"/> to the default value, 
        ///  set the  <see cref="Capacity"/> property directly
        ///  This method is an O(<see cref="Count"/>) operation.
        /// </remarks>
        public virtual void TrimToSize()
		{
			// Shrinks the array to exactly Count. An empty list gets DefaultCapacity instead,
			// because Resize never allocates zero slots.
			_data.Resize(_data.Count);
		}
		#endregion


		#region IMPLEMENTATION
		private void AddRange(IAECElement[] items, int count)
		{
			// An empty source returns before any check or growth, so no capacity is allocated for
			// it.
			if (count == 0)
				return; // collection is empty
			if (_data.IsUnique)
                for (int i = 0; i < count; i++)
				{
					Check(items[i]);
					for (int j = 0; j < i; j++)
						if (ReferenceEquals(items[i], items[j]))
							throw new NotSupportedException("DuplicateValueException");
				}
            // The list grows at most once for the whole range.
            if (_data.Count + count > _data.Items.Length)
                _data.EnsureCapacity(_data.Count + count);
			// Only the first count entries of items are copied. When items is another list's
			// backing array, its slots past that list's Count are left out.
			Array.Copy(items, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		}


		/// <summary>
		/// Checks if collection is unique.
		/// </summary>
		private void Check()
		{
			// The loop runs from the end down to index 1. Each element is compared with the
			// position of its first reference-equal occurrence, and finding an earlier index means
			// a duplicate exists. Index 0 cannot have an earlier twin, so it is skipped. An empty
			// or one-element list passes at once. Because IndexOf is used, each step scans from
			// the start, so the check costs O(Count²).
			IAECElement[] items = _data.Items; // to reduce calls to field
            for (int i = _data.Count - 1; i > 0; i--)
            {
                // Null entries count as equal to each other here, so two nulls make the list
                // non-unique.
                if (IndexOf(items[i]) < i)
                    throw new InvalidOperationException("CollectionIsNotUniqueException");
            }
		}


        /// <summary>
        /// Checks if value can be added to collection.
        /// </summary>
        /// <param name="value"></param>
        private void Check(IAECElement value)
        {
            // Equality here is by reference, through IndexOf. Two distinct objects that compare
            // equal in any other sense may both be added. A second null is rejected when one is
            // already present.
            if (IndexOf(value) >= 0)
                throw new NotSupportedException("DuplicateValueException");
        }


        /// <summary>
        /// Checks if value can be added to collection at specified index.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="index"></param>
        private void Check(IAECElement value, int index)
        {
            // The value already at index is allowed, so assigning an element back to its own slot
            // does not count as a duplicate.
            int actualIndex = IndexOf(value);
            if (actualIndex >= 0 && actualIndex != index)
                throw new NotSupportedException("DuplicateValueException");
		}
		#endregion


		#region NESTED
		/// <summary>
		/// Read-only <see cref="AECElementList"/> wrapper.
		/// </summary>
		private sealed class ReadOnlyAECElementList : AECElementList
		{
			/// <summary>
			/// Shares the wrapped list's Data, so it reads live contents. Every mutating member
			/// below is overridden to throw.
			/// </summary>
			public ReadOnlyAECElementList(Data data) : base(data)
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
                    throw new NotSupportedException("CollectionReadOnlyException");
                }
			}

			public override bool IsFixedSize
			{
				get
				{
					// Reports a fixed size, unlike the base list, because its size cannot change
					// through the wrapper. It can still change through the wrapped list.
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
                    throw new NotSupportedException("CollectionReadOnlyException");
                }
			}

			public override IAECElement this[int index]
			{
				get
				{
					return base[index];
				}

				set
				{
                    throw new NotSupportedException("CollectionReadOnlyException");
                }
			}

            public override int Add(IAECElement value)
            {
                throw new NotSupportedException("CollectionReadOnlyException");
			}

			public override void AddRange(AECElementList collection)
			{
                throw new NotSupportedException("CollectionReadOnlyException");
			}

			public override void AddRange(IAECElement[] array)
			{
                throw new NotSupportedException("CollectionReadOnlyException");
			}

			public override void Clear()
			{
                throw new NotSupportedException("CollectionReadOnlyException");
			}

            /// <summary>
            /// Creates a shallow copy of the <see cref="ReadOnlyAECElementList"/>.
            /// </summary>
            /// <returns>
            /// A shallow copy of the <see cref="ReadOnlyAECElementList"/>.
            /// </returns>
            public override object Clone()
			{
                // The base Clone copies the elements into fresh storage. The resulting read-only
                // list is therefore detached from the original and no longer follows its changes.
                AECElementList list = (AECElementList)base.Clone();
                return new ReadOnlyAECElementList(list._data);
			}

			public override void Insert(int index, IAECElement value)
			{
                throw new NotSupportedException("CollectionReadOnlyException");
			}

			public override void RemoveAt(int index)
			{
                throw new NotSupportedException("CollectionReadOnlyException");
			}

			public override void RemoveRange(int index, int count)
			{
                throw new NotSupportedException("CollectionReadOnlyException");
			}

			public override void Reverse()
			{
                throw new NotSupportedException("CollectionReadOnlyException");
			}

			public override void Reverse(int index, int count)
			{
                throw new NotSupportedException("CollectionReadOnlyException");
			}

			public override void Sort()
			{
                throw new NotSupportedException("CollectionReadOnlyException");
			}

			public override void Sort(IComparer comparer)
			{
                throw new NotSupportedException("CollectionReadOnlyException");
			}

			public override void Sort(int index, int count, IComparer comparer)
			{
                throw new NotSupportedException("CollectionReadOnlyException");
			}

			public override void TrimToSize()
			{
                throw new NotSupportedException("CollectionReadOnlyException");
			}
		}


        /// <summary>
        /// Enumerates the <see cref="AECElementList"/>.
        /// </summary>
        [Serializable]
        private sealed class Enumerator : IAECElementEnumerator, IEnumerator
        {
            /// <summary>
            /// The data of collection being enumerated.
            /// </summary>
            private readonly Data _data;
            /// <summary>
            /// The expected number of elements.
            /// </summary>
            private int _count;
            /// <summary>
			/// The zero-based index of the current element.
			/// </summary>
			private int _index;

            /// <summary>
            /// Initializes a new instance of the <see cref="Enumerator"/> class 
            /// that enumerates all the elements of the collection.
            /// </summary>
            /// <param name="data">The data of collection to enumerate.</param>
            internal Enumerator(Data data)
            {
                // The enumerator shares the Data instance rather than the list. This lets
                // enumerators from a read-only wrapper see changes made through the wrapped list.
                _data = data;
                _count = data.Count;
                _index = -1;
            }

            /// <summary>
            /// Gets the current element in the collection.
            /// </summary>
            /// <value>The current element in the collection </value>
            /// <exception cref="InvalidOperationException">
            /// The enumerator is positioned before the first element of the collection or after the last element.
            /// </exception>
            public IAECElement Current
            {
                get
                {
                    // This checks the live Count, so Current throws both before the first MoveNext
                    // and after MoveNext has returned false.
                    if (_index < 0 || _index >= _data.Count)
                        throw new InvalidOperationException("EnumIsReset");

                    return _data.Items[_index];
                }
            }

            /// <summary>
            /// Gets the current element in the collection.
            /// </summary>
            /// <value>The current element in the collection.</value>
            object IEnumerator.Current
            {
                get
                {
                    return Current;
                }
            }

            /// <summary>
            /// Advances the enumerator to the next element of the collection.
            /// </summary>
            /// <returns>
            /// <see langword="true"/> if the enumerator was successfully advanced to the next element; 
            /// <see langword="false"/> if the enumerator has passed the end of the collection.
            /// </returns>
            /// <exception cref="InvalidOperationException">The collection was modified after the enumerator was created.</exception>
            public bool MoveNext()
            {
                // Modification is detected only through a change in Count. Replacing an element
                // through the indexer, or sorting or reversing, keeps Count unchanged, so
                // enumeration continues over the rearranged items without an exception.
                if (_count != _data.Count)
                    throw new InvalidOperationException("CollectionWasModified");

                // The index is compared with the Count captured at creation or Reset, not the live
                // Count. The check above guarantees the two are equal at this point.
                return ++_index < _count;
            }

            /// <summary>
            /// Sets the enumerator to its initial position, which is before the first element in the collection.
            /// </summary>
            public void Reset()
            {
                // Reset takes a fresh snapshot of Count, so an enumerator can be reused after the
                // list has changed.
                _count = _data.Count;
                _index = -1;
            }
        }


        /// <summary>
        /// Stores the elements and state of the list.
        /// </summary>
        [NotObfuscate]
        [Serializable]
        private sealed class Data
        {
            /// <summary>
            /// The capacity of the <see cref="AECElementList"/> when the collection 
            /// is initialized using default constructor.
            /// </summary>
            public const int DefaultCapacity = 16;

            /// <summary>
            /// The elements contained in the <see cref="AECElementList"/>.
            /// </summary>
            [NotObfuscate]
            public IAECElement[] Items;
            /// <summary>
            /// The number of elements actually contained in the <see cref="AECElementList"/>.
            /// </summary>
            [NotObfuscate]
            public int Count;
            /// <summary>
            /// A value indicating whether items in the <see cref="AECElementList"/> are unique.
			/// </summary>
            [NotObfuscate]
            public bool IsUnique;

            public Data()
            {
            }

            /// <summary>
            /// Tests whether collection can be copied to array with specified start index.
            /// </summary>
            /// <param name="array"></param>
            /// <param name="arrayIndex"></param>
            public void TestCopyTo(Array array, int arrayIndex)
            {
                if (array == null)
                    throw new BaseArgumentNullException("array");
                if (array.Rank > 1)
                    throw new ArgumentException("MultidimensionalArrayInvalid", "array");
                // Copying nothing to index 0 is accepted even for an empty target array. Without
                // this, the index check below would reject it.
                if (arrayIndex == 0 && Count == 0)
                    return; // nothing to do
                if (arrayIndex < 0)
                    throw new BaseArgumentOutOfRangeException("arrayIndex", arrayIndex, "NonNegativeNumberRequiredException");
                if (arrayIndex >= array.Length)
                    throw new ArgumentException("ArrayIndexOutOfBounds", "arrayIndex");
                // For example, 5 elements into an array of length 8 at index 4 leave only 4 free
                // slots, so the call fails.
                if (Count > array.Length - arrayIndex)
                    throw new ArgumentException("SourceCollectionIsTooLarge", "array");
            }

            /// <summary>
            /// Growth doubles the current length, or starts at DefaultCapacity when the array is
            /// empty, and never goes below min. For example, a full list of 16 grows to 32 on the
            /// next Add, while an AddRange needing 40 slots from a length of 16 grows straight to
            /// 40.
            /// </summary>
            public void EnsureCapacity(int min)
            {
                int capacity = (Items.Length == 0) ? DefaultCapacity : 
                    Items.Length * 2;
                if (capacity < min)
                    capacity = min;
                Resize(capacity);
            }

            public void Resize(int value)
            {
                // Returning early when the length already matches keeps the existing array, so no
                // copy is made and references to the same array stay valid.
                if (value == Items.Length)
                    return; // nothing to do
                // A requested capacity of zero allocates DefaultCapacity slots instead, so Items
                // is never left at length zero through Resize. TrimToSize on an empty list
                // therefore yields a capacity of 16, not 0.
                if (value == 0)
                {
                    Items = new IAECElement[DefaultCapacity];
                    return;
                }
                IAECElement[] temp = new IAECElement[value];
                // Only the first Count slots are copied. Slots past Count are unused, so dropping
                // them loses nothing as long as value is at least Count, which the Capacity setter
                // enforces.
                Array.Copy(Items, temp, Count);
                Items = temp;
            }
        }
		#endregion
    }
}
