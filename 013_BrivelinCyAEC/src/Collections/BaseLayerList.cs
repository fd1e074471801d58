namespace Brivelin.CyAEC.Collections
{
	using System;
	using Brivelin.PrilaZo;
	using Brivelin.CyCore.Collections;
	using Brivelin.CyAEC.Elements;
	using Brivelin.CyAEC.Elements.Layer;
	using obj = System.Object;
	using al = System.Collections;

	/// <summary>
	/// An indexed collection of layers.
	/// </summary>
	
	[Serializable]
	public class BaseLayerList : IBaseLayerList, IBaseLayerCollection, al::IList, al::ICollection, al::IEnumerable, ICloneable
	{
		[System.NonSerialized]
		private BaseLayoutProperties _parentLayout = null;
		
		//! <summary>
		//! Storage for the actual collection object.
		//! </summary>
		[NineRays.Obfuscator.NotObfuscateAttribute]
		private readonly Data _data;

		#region Init
		/// <summary>
		/// Sets the owning layout again after deserialization (the owner is not serialized), and
		/// so each layer's owner and index, which the layers do not store either.
		/// </summary>
		public void OnDeserialization(BaseLayoutProperties parentLayout)
		{
			SetRange(parentLayout);
		}

		/// <summary>
		/// Shared by every constructor and by ReadOnlyList. Data is passed in so that a read-only view can
		/// reuse the storage of another list.
		/// </summary>
		private BaseLayerList(BaseLayoutProperties parentLayout, Data data)
		{
			_parentLayout = parentLayout;
			_data = data;
		}
		
		//! <summary>
		//! Initializes a new instance of the <see cref="BaseLayerList"/> class 
		//! that is empty and has the default initial capacity. 
		//! </summary>
		public BaseLayerList() : 
		this(null, new Data())
		{
			_data.Items = new BaseLayer[Data.DefaultCapacity];
		}
		
		/// <summary>
		/// Initializes a new instance of the <see cref="BaseLayerList"/> class 
		/// that is empty and has the specified initial capacity. 
		/// </summary>
		public BaseLayerList(BaseLayoutProperties parentLayout, int capacity) : 
		this(parentLayout, new Data())
		{
			if (capacity < 0)
                throw new ArgumentOutOfRangeException("capacity", capacity, Context.kvma(23941));
			_data.Items = new BaseLayer[capacity];
		}
		
		/// <summary>
		/// Initializes a new instance of the <see cref="BaseLayerList"/> class 
		/// that contains elements copied from the specified collection 
		/// and has an initial capacity equal to the number of elements copied. 
		/// </summary>
		public BaseLayerList(BaseLayerList collection) : 
		this(collection == null ? null : collection._parentLayout, new Data())
		{
			if (collection == null)
                throw new ArgumentNullException("collection");
			// Capacity is sized to exactly the source count, so AddRange below never has to grow
			// the array.
			_data.Items = new BaseLayer[collection.Count];
			// Items and Count are read separately because the backing array can be longer than
			// Count.
			AddRange(collection._data.Items, collection.Count);
		}
		
		/// <summary>
		/// Initializes a new instance of the <see cref="BaseLayerList"/> class 
		/// that contains elements copied from the specified array 
		/// and has an initial capacity equal to the number of elements copied. 
		/// </summary>
		public BaseLayerList(BaseLayoutProperties parentLayout, BaseLayer[] array) : 
		this(parentLayout, new Data())
		{
			if (array == null)
                throw new ArgumentNullException("array");
			_data.Items = new BaseLayer[array.Length];
			AddRange(array, array.Length);
		}
		#endregion
		
		#region Additional Properties
		public BaseLayoutProperties ParentLayout
		{
			get
			{
				return _parentLayout;
			}
		}
		#endregion
		
		#region Properties
		//! <summary>
		//! Gets or sets the number of elements that 
		//! the <see cref="BaseLayerList"/> can contain. 
		//! </summary>
		public virtual int Capacity
		{
			get
			{
				return _data.Items.Length;
			}
			set
			{
				// Capacity may not fall below Count, because SetCapacity copies only Count
				// elements.
				if (value < _data.Count)
                    throw new ArgumentOutOfRangeException("value", value, Context.kvma(23941));
				_data.SetCapacity(value);
			}
		}
		
		//! <summary>
		//! Gets the number of elements actually contained in 
		//! the <see cref="BaseLayerList"/>. 
		//! </summary>
		public int Count
		{
			get
			{
				return _data.Count;
			}
		}
		
		//! <summary>
		//! Gets a value indicating whether 
		//! the <see cref="BaseLayerList"/> has a fixed size. 
		//! </summary>
		public virtual bool IsFixedSize
		{
			get
			{
				return false;
			}
		}
		
		//! <summary>
		//! Gets a value indicating whether 
		//! the <see cref="BaseLayerList"/> is read-only. 
		//! </summary>
		public virtual bool IsReadOnly
		{
			get
			{
				return false;
			}
		}
		
		//! <summary>
		//! Gets a value indicating whether access to 
		//! the <see cref="BaseLayerList"/> is synchronized (thread-safe).
		//! </summary>
		//! <returns>
		//! <think>
		//! This mean that the synchronization support applied only at 
		//! the <see cref="ICollection.SyncRoot"/> and not to the collection.
		//! </think>
		//! This does not guarantee the synchronization of access to 
		//! the underlying collection object. 
		//! To synchronize access to the underlying collection object, 
		//! use <see cref="ICollection.SyncRoot"/>.
		//! </returns>
		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}
		
		//! <summary>
		//! Gets or sets a value indicating whether 
		//! the elements of the <see cref="BaseLayerList"/> is unique. 
		//! </summary>
		public virtual bool IsUnique
		{
			get
			{
				return _data.IsUnique;
			}
			set
			{
				// When uniqueness is switched on, existing duplicates are checked first; if they
				// are found it throws and the flag stays off.
				if (value == _data.IsUnique)
					return;
				
				//! Changes nothing if value set to false. 
				//! Otherwize checks elements on uniqueness. 
				if (value)
					CheckElementsOnUniqueness();
				
				//! Sets the new value.
				_data.IsUnique = value;
			}
		}
		
		/// <summary>
		/// Gets or sets the element of the <see cref="BaseLayerList"/> 
		/// with the specified index. 
		/// </summary>
		/// <value>
		/// <think>
		/// This method is an O(1) operation.
		/// </think>
		/// </value>
		/// <exception cref="ArgumentOutOfRangeException">
		/// <paramref name="index"/> is less than 0. 
		/// -and-
		/// <paramref name="index"/> is equal to or greater than 
		/// <see cref="Count"/>.
		/// </exception>
		public virtual BaseLayer this[int index]
		{
			get
			{
				//! Checks the index. 
				if (index < 0)
                    throw new ArgumentOutOfRangeException("index", index, Context.kvma(23941));
				if (index >= _data.Count)
                    throw new ArgumentOutOfRangeException("index", index, Context.kvma(62193));
				return _data.Items[index];
			}
			set
			{
				//! Checks the index. 
				if (index < 0)
                    throw new ArgumentOutOfRangeException("index", index, Context.kvma(23941));
				if (index >= _data.Count)
                    throw new ArgumentOutOfRangeException("index", index, Context.kvma(62193));
				
				//! In case when the collect is unique ensures that the element 
				//! is unique.
				if (_data.IsUnique)
					EnsureElementIsUnique(value, index);
				
				//! Sets the element at the specified index. 
				_data.Items[index] = value;
			}
		}
		
		#region IList Members
		/// <summary>
		/// Gets or sets the element with the specified index, explicit 
		/// interface implementation. 
		/// </summary>
		/// <value>
		/// <think>
		/// This method is an <i>O(1)</i> operation.
		/// </think>
		/// </value>
		object al::IList.this[int index]
		{
			get
			{
				return this[index];
			}
			set
			{
				this[index] = (BaseLayer) value;
			}
		}
		
		/// <summary>
		/// Gets an object that can be used to synchronize 
		/// access to the <see cref="BaseLayerList"/>. 
		/// </summary>
		public object SyncRoot
		{
			get
			{
				return _data;
			}
		}
		#endregion
		#endregion
		
		#region Methods
		#region IList Members
		/// <summary>
		/// Adds an element to the end of the <see cref="BaseLayerList"/>. 
		/// </summary>
		/// <value>
		/// <think>
		/// The index is the number of elements in 
		/// the <see cref="BaseLayerList"/> before this operation.
		/// </think>
		/// </value>
		/// <returns>
		/// The index at which the element has been added.
		/// </returns>
		public virtual int Add(BaseLayer value)
		{
			//! Ensures that the element is unique when necessary.
			if (_data.IsUnique)
				EnsureElementIsUnique(value);
			
			//! Sets the capacity if necessary.
			int count = _data.Count;
			// Grows only when the array is full; EnsureCapacity may allocate more than one extra
			// slot.
			if (count == _data.Items.Length)
				_data.EnsureCapacity(count + 1);
			
			//! Adds the element to the end of the collection. 
			_data.Items[count] = value;
			// A null entry is stored as is, with no owner or index to set on it.
			if (_data.Items[count] != null)
			{
				_data.Items[count].ParentLayout = _parentLayout;
				_data.Items[count].LayerIndex = count;
			}
			// Post-increment returns the index the element was placed at, which is the old Count.
			return _data.Count++;
		}
		
		int al::IList.Add(obj value)
		{
			return Add((BaseLayer) value);
		}
		
		/// <summary>
		/// Adds the elements of the specified collection 
		/// to the end of the <see cref="BaseLayerList"/>. 
		/// </summary>
		/// <exception cref="ArgumentNullException">
		/// <paramref name="collection"/> is null.
		/// </exception>
		public virtual void AddRange(BaseLayerList collection)
		{
			if (collection == null)
                throw new ArgumentNullException("collection");
			AddRange(collection._data.Items, collection.Count);
		}

		public virtual void AddRange(BaseLayer[] array)
		{
			if (array == null)
                throw new ArgumentNullException("array");
			AddRange(array, array.Length);
		}
		
		/// <summary>
		/// Searches each element of 
		/// the sorted <see cref="BaseLayerList"/> and returns 
		/// the zero-based index of the element. 
		/// </summary>
		/// <returns>
		/// The zero-based index of <paramref name="value"/> if it has been found; 
		/// otherwise, a negative number. 
		/// </returns>
		/// <exception cref="ArgumentException">
		/// <paramref name="value"/> is <see langword="null"/> and 
		/// <paramref name="comparer"/> is not <see langword="null"/>. 
		/// 
		/// -or-
		/// <paramref name="comparer"/> is <see langword="null"/>, 
		/// <paramref name="value"/> is of a type that is not compatible 
		/// with the elements of the collection, and the collection 
		/// contains <see langword="null"/> elements. 
		/// 
		/// -or-
		/// <paramref name="comparer"/> is <see langword="null"/>, 
		/// <paramref name="value"/> is of a type that is not compatible 
		/// with the elements of the collection, and not all of the elements 
		/// in the array implement the <see cref="IComparable"/> interface. 
		/// 
		/// -or-
		/// <paramref name="comparer"/> is <see langword="null"/> and 
		/// the collection is sorted incorrectly. 
		/// </exception>
		public int BinarySearch(BaseLayer value, al::IComparer comparer)
		{
			// Searches only the live range 0..Count, so the unused tail slots are never compared.
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}

		/// <summary>
		/// Searches a range of elements in the sorted <see cref="BaseLayerList"/> 
		/// for the specified element using the specified comparer 
		/// and returns the zero-based index of the element. 
		/// </summary>
		/// <returns>
		/// The zero-based index of <paramref name="value"/> if it has been found; 
		/// otherwise, a negative number. 
		/// </returns>
		/// <exception cref="ArgumentOutOfRangeException">
		/// <paramref name="index"/> is less than 0. 
		/// 
		/// <paramref name="count"/> is less than 0. 
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <paramref name="index"/> and <paramref name="count"/> do not denote 
		/// a valid range of elements in the array. 
		/// 
		/// -or-
		/// <paramref name="value"/> is <see langword="null"/> and 
		/// <paramref name="comparer"/> is not <see langword="null"/>. 
		/// 
		/// -or-
		/// <paramref name="comparer"/> is <see langword="null"/>, 
		/// <paramref name="value"/> is of a type that is not compatible 
		/// with the elements of the collection, and the collection 
		/// contains <see langword="null"/> elements. 
		/// 
		/// -or-
		/// <paramref name="comparer"/> is <see langword="null"/>, 
		/// <paramref name="value"/> is of a type that is not compatible 
		/// with the elements of the collection, and not all of the elements 
		/// in the array implement the <see cref="IComparable"/> interface. 
		/// 
		/// -or-
		/// <paramref name="comparer"/> is <see langword="null"/> and 
		/// the collection is sorted incorrectly. 
		/// </exception>
		public int BinarySearch(int index, int count, BaseLayer value, al::IComparer comparer)
		{
			if (index < 0)
                throw new ArgumentOutOfRangeException("index", index, Context.kvma(23941));
			if (count < 0)
                throw new ArgumentOutOfRangeException("count", count, Context.kvma(23941));
			// Index and count are already known to be non-negative at this point, so a range
			// running past Count is the only case left.
			if (index + count > _data.Count)
                throw new ArgumentException(Context.kvma(64817));

			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}
		
		/// <summary>
		/// Removes all elements from the <see cref="BaseLayerList"/>. 
		/// </summary>
		/// <value>
		/// The count is set to zero, and references to other elements 
		/// are released. 
		/// </value>
		public virtual void Clear()
		{
			if (_data.Count == 0)
				return;
			
			// Clears the live range only; the tail beyond Count is already null. Capacity stays as
			// it was, and the removed layers keep their ParentLayout and LayerIndex.
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}
		
		//! <summary>
		//! Creates a shallow copy of the <see cref="BaseLayerList"/>. 
		//! </summary>
		//! <returns>
		//! A shallow copy of the <see cref="BaseLayerList"/>. 
		//! </returns>
		//! <remarks>
		//! A shallow copy of a collection is a copy of the collection 
		//! structure, not the elements. With a shallow copy, 
		//! a new collection is created, and the references 
		//! in the new collection are copied to it. 
		//! Changes made to the underlying elements 
		//! are reflected in the cloned collection.
		//! </remarks>
		public virtual object Clone()
		{
			// The clone's array is sized to Count, and the uniqueness flag is carried over so the
			// same rule applies to the copy.
			BaseLayerList clone = new BaseLayerList(_parentLayout, _data.Count);
			Array.Copy(_data.Items, 0, clone._data.Items, 0, _data.Count);
			clone._data.Count = _data.Count;
			clone._data.IsUnique = _data.IsUnique;
			return clone;
		}
		
		/// <summary>
		/// Determines whether an element is in the <see cref="BaseLayerList"/>. 
		/// </summary>
		/// <returns>
		/// <see langword="true"/> if <see langword="true"/> value has found; 
		/// otherwise, <see langword="false"/>. 
		/// </returns>
		/// <value>
		/// <think>
		/// <para>
		/// This method performs a linear search; 
		/// therefore, this method is an <i>O(n)</i> operation, 
		/// where n is <see cref="Count"/>.
		/// </para>
		/// <para>
		/// This method uses <see cref="Object.Equals"/> to determine 
		/// whether an element is in the <see cref="BaseLayerList"/>.
		/// </para>
		/// </think>
		/// </value>
		public bool Contains(BaseLayer value)
		{
			return IndexOf(value) >= 0;
		}
		
		bool al::IList.Contains(obj value)
		{
			return Contains((BaseLayer) value);
		}
		
		/// <summary>
		/// Creates a deep copy of the <see cref="BaseLayerList"/> object. 
		/// </summary>
		/// <returns>
		/// A deep copy of the <see cref="BaseLayerList"/> instance.
		/// </returns>
		public BaseLayerList Copy()
		{
			//! Makes a shallow copy.
			int count = _data.Count;
			// The owner layout is shared. Each layer is cloned, but ParentLayout and LayerIndex
			// are not reassigned on the copies, and IsUnique is not carried over.
			BaseLayerList clone = new BaseLayerList(_parentLayout, count);
			
			//! Makes a deep copy.
			BaseLayer[] srcItems = _data.Items, dstItems = clone._data.Items; 
			for (int i = 0; i < count; ++i)
			{
				// Null entries stay null in the copy rather than being cloned.
				if (srcItems[i] != null)
					dstItems[i] = (BaseLayer) srcItems[i].Clone();
			}
			clone._data.Count = count;
			
			//! Makes the replica.
			return clone;
		}
		
		/// <overloads>
		/// Copies a range of elements from the <see cref="BaseLayerList"/> 
		/// to a compatible one-dimensional array, 
		/// starting at the beginning of the target array. 
		/// </overloads>
		/// <summary>
		/// Copies a range of elements
		/// from the <see cref="BaseLayerList"/> 
		/// to a compatible one-dimensional array, 
		/// starting at the beginning of the target array.
		/// </summary>
		/// <param name="array">
		/// The one-dimensional <see cref="Array"/>
		/// that is the destination of the elements copied 
		/// from the <see cref="BaseLayerList"/>. 
		/// The <see cref="Array"/> must have zero-based indexing.
		/// </param>
		/// <exception cref="ArgumentNullException">
		/// <paramref name="array"/> is a null reference 
		/// (<see langword="Nothing"/> in Visual Basic).
		/// </exception>
		public void CopyTo(BaseLayer[] array)
		{
			((al::ICollection) this).CopyTo(array, 0);
		}
		
		/// <param name="array">
		/// The one-dimensional <see cref="Array"/> 
		/// that is the destination of the elements copied
		/// from the <see cref="BaseLayerList"/>. 
		/// The <see cref="Array"/> must have zero-based indexing.
		/// </param>
		/// <param name="arrayIndex">
		/// The zero-based index in <paramref name="array"/> 
		/// at which copying begins.
		/// </param>
		/// <exception cref="ArgumentNullException">
		/// <paramref name="array"/> is a null reference 
		/// (<see langword="Nothing"/> in Visual Basic).
		/// </exception>
		public void CopyTo(BaseLayer[] array, int arrayIndex)
		{
			((al::ICollection) this).CopyTo(array, arrayIndex);
		}
		
		void al::ICollection.CopyTo(Array array, int arrayIndex)
		{
			_data.VerifyValues(array, arrayIndex);
			// Copies only Count elements after VerifyValues has checked that the destination has
			// room for them.
			Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}
		
		/// <summary>
		/// Returns an enumerator that iterates through 
		/// the <see cref="BaseLayerList"/>. 
		/// </summary>
		/// <returns>
		/// An <see cref="IEnumerator"/> 
		/// for the entire <see cref="BaseLayerList"/>.
		/// </returns>
		public IBaseLayerEnumerator GetEnumerator()
		{
			return new Enumerator(_data);
		}
		
		al::IEnumerator al::IEnumerable.GetEnumerator()
		{
			// The cast works because Enumerator implements both interfaces.
			return (al::IEnumerator) GetEnumerator();
		}
		
		/// <summary>
		/// Searches for the specified object and returns 
		/// the zero-based index of the first occurrence 
		/// within the entire <see cref="BaseLayerList"/>. 
		/// </summary>
		/// <returns>
		/// The zero-based index of the first occurrence of value 
		/// within the entire <see cref="BaseLayerList"/>, 
		/// if found; otherwise, -1.
		/// </returns>
		/// <value>
		/// <think>
		/// <para>
		/// This method performs a linear search; 
		/// therefore, this method is an <i>O(n)</i> operation, 
		/// where n is <see cref="Count"/>.
		/// </para>
		/// <para>
		/// This method uses the <see cref="Object.Equals"/> 
		/// to determine whether an object equals an element in the same array. 
		/// </para>
		/// </think>
		/// </value>
		public int IndexOf(BaseLayer value)
		{
			int count = _data.Count;
			BaseLayer[] items = _data.Items;

			// Null is searched for by reference, because calling Equals on a null value would
			// throw.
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
				// Equals is called on the value being searched for, so its own override decides
				// equality and null slots simply compare false.
				if (value.Equals(items[i]))
					return i;
			}
			return -1;
		}

		int al::IList.IndexOf(obj value)
		{
			return IndexOf((BaseLayer) value);
		}
		
		/// <summary>
		/// Inserts an element into the <see cref="BaseLayerList"/> 
		/// at the specified index.
		/// </summary>
		/// <value>
		/// <think>
		/// <para>
		/// This method is an <i>O(n)</i>
		/// operation, where n is <see cref="Count"/>.
		/// </para>
		/// <para>
		/// If <paramref name="index"/> is equal to <see cref="Count"/>, 
		/// then <paramref name="value"/> is appended to the end of 
		/// the collection, similar to the <see cref="Add"/>
		/// method. 
		/// </para>
		/// </think>
		/// </value>
		/// <exception cref="ArgumentOutOfRangeException">
		/// <paramref name="index"/> is less than 0. 
		/// 
		/// -or-
		/// <paramref name="index"/> is greater than <see cref="Count"/>.
		/// </exception>
		public virtual void Insert(int index, BaseLayer value)
		{
			int count = _data.Count;

			//! Checks the index.
			if (index < 0)
                throw new ArgumentOutOfRangeException("index", index, Context.kvma(23941));
			// Index may equal Count, which appends to the end.
			if (index > count)
                throw new ArgumentOutOfRangeException("index", index, Context.kvma(85684));

			//! Ensures element is unique when necessary.
			if (_data.IsUnique)
				EnsureElementIsUnique(value);
			
			//! Sets the capacity if necessary.
			if (count == _data.Items.Length)
				_data.EnsureCapacity(count + 1);
			// Shifts the tail one slot to the right, which requires the spare slot ensured above.
			// Only the inserted layer gets its LayerIndex; the shifted layers keep their old
			// values.
			if (index < count)
				Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
			
			//! Inserts the element into the collection. 
			_data.Items[index] = value;
			if (_data.Items[index] != null)
			{
				_data.Items[index].ParentLayout = _parentLayout;
				_data.Items[index].LayerIndex = index;
			}
			_data.Count++;
		}
		
		void al::IList.Insert(int index, obj value)
		{
			Insert(index, (BaseLayer) value);
		}
		
		/// <summary>
		/// Returns a read-only copy of the specified collection. 
		/// </summary>
		/// <returns>
		/// A read-only copy of <paramref name="collection"/>. 
		/// </returns>
		/// <exception cref="ArgumentNullException">
		/// <paramref name="collection"/> is a null reference 
		/// (<see langword="Nothing"/> in Visual Basic).
		/// </exception>
		public static BaseLayerList ReadOnly(BaseLayerList collection)
		{
			if (collection == null)
                throw new ArgumentNullException("collection");
			// The view is built on the collection's own Data instance, not on a copy.
			return new ReadOnlyList(collection._parentLayout, collection._data);
		}
		
		/// <summary>
		/// Removes the first occurrence of a specific object 
		/// from the <see cref="BaseLayerList"/>. 
		/// </summary>
		public void Remove(BaseLayer value)
		{
			int index = IndexOf(value);
			// A value that is not found is ignored without an exception.
			if (index >= 0)
				RemoveAt(index);
		}
		
		void al::IList.Remove(obj value)
		{
			Remove((BaseLayer) value);
		}
		
		/// <summary>
		/// Removes the element at the specified index 
		/// of the <see cref="BaseLayerList"/>. 
		/// </summary>
		/// <value>
		/// <think>
		/// This method is an <i>O(n)</i> operation, 
		/// where n is <see cref="Count"/>.
		/// </think>
		/// </value>
		/// <exception cref="ArgumentOutOfRangeException">
		/// <paramref name="index"/> is less than 0. 
		/// 
		/// -or-
		/// <paramref name="index"/> is equal to or greater than 
		/// <see cref="Count"/>.
		/// </exception>
		public virtual void RemoveAt(int index)
		{
			//! Checks the index. 
			if (index < 0)
                throw new ArgumentOutOfRangeException("index", index, Context.kvma(23941));
			if (index >= _data.Count)
                throw new ArgumentOutOfRangeException("index", index, Context.kvma(62193));
			
			//! Removes the element at the specified index. 
			int count = --_data.Count;
			BaseLayer[] items = _data.Items;
			if (index < count)
				Array.Copy(items, index + 1, items, index, count - index);
			// Clears the slot that has been freed so the array holds no stale reference past
			// Count.
			items[count] = null;
		}
		
		/// <summary>
		/// Removes a range of elements from the <see cref="BaseLayerList"/>. 
		/// </summary>
		/// <value>
		/// <think>
		/// This method is an <i>O(n)</i> operation, 
		/// where n is <see cref="Count"/>.
		/// </think>
		/// </value>
		/// <exception cref="ArgumentOutOfRangeException">
		/// <paramref name="index"/> is less than 0. 
		/// 
		/// -or-
		/// <paramref name="count"/> is less than 0.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <paramref name="index"/> and <paramref name="count"/> do not denote 
		/// a valid range of elements in the <see cref="BaseLayerList"/>.
		/// </exception>
		public virtual void RemoveRange(int index, int count)
		{
			//! Checks the index and count. 
			if (index < 0)
                throw new ArgumentOutOfRangeException("index", index, Context.kvma(23941));
			if (count < 0)
                throw new ArgumentOutOfRangeException("count", count, Context.kvma(23941));
			if (index + count > _data.Count)
                throw new ArgumentException(Context.kvma(64817));
			if (count == 0)
				return;
			
			//! Removes the specified range of elements. 
			_data.Count -= count;
			if (index < _data.Count)
				Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			Array.Clear(_data.Items, _data.Count, count);
		}
		
		/// <summary>
		/// Reverses the order of the elements in the entire 
		/// <see cref="BaseLayerList"/>. 
		/// </summary>
		public virtual void Reverse()
		{
			// With fewer than two elements there is nothing to reverse or sort, so the array call
			// is skipped.
			if (_data.Count > 1)
				Array.Reverse(_data.Items, 0, _data.Count);
		}
		
		/// <summary>
		/// Reverses the order of the elements in the specified range. 
		/// </summary>
		/// <exception cref="ArgumentOutOfRangeException">
		/// <paramref name="index"/> is less than 0. 
		/// 
		/// -or-
		/// <paramref name="count"/> is less than 0.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <paramref name="index"/> and <paramref name="count"/> do not denote 
		/// a valid range of elements in the <see cref="BaseLayerList"/>.
		/// </exception>
		public virtual void Reverse(int index, int count)
		{
			if (index < 0)
                throw new ArgumentOutOfRangeException("index", index, Context.kvma(23941));
			if (count < 0)
                throw new ArgumentOutOfRangeException("count", count, Context.kvma(23941));
			if (index + count > _data.Count)
                throw new ArgumentException(Context.kvma(64817));

			// Checking count > 1 is enough; the range has already been validated against Count.
			if (count > 1 && _data.Count > 1)
				Array.Reverse(_data.Items, index, count);
		}
		
		/// <overloads>
		/// Sorts the elements in the entire <see cref="BaseLayerList"/>. 
		/// </overloads>
		/// <summary>
		/// Sorts the elements in the entire <see cref="BaseLayerList"/> 
		/// using the <see cref="IComparable"/> 
		/// implementation of each element of the <see cref="BaseLayerList"/>.
		/// </summary>
		/// <exception cref="InvalidOperationException">
		/// The default comparer <see cref="Comparer.Default"/> cannot find 
		/// an implementation of the <see cref="IComparable"/> interface 
		/// for one or more elements in 
		/// the <see cref="BaseLayerList"/>.
		/// </exception>
		public virtual void Sort()
		{
			if (_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count);
		}
		
		/// <summary>
		/// Sorts the elements in the entire <see cref="BaseLayerList"/> 
		/// using the specified comparer.
		/// </summary>
		/// <exception cref="InvalidOperationException">
		/// <paramref name="comparer"/> is <see langword="null"/>, 
		/// and the default comparer <see cref="Comparer.Default"/> 
		/// cannot find implementation of the 
		/// <see cref="IComparable"/> interface 
		/// for one or more elements in 
		/// the <see cref="BaseLayerList"/>.
		/// 
		/// -or-
		/// The implementation of <paramref name="comparer"/> 
		/// caused an error during the sort. For example, 
		/// <paramref name="comparer"/> might not return 0 
		/// when comparing an element with itself.
		/// </exception>
		public virtual void Sort(al::IComparer comparer)
		{
			if (_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count, comparer);
		}
		
		/// <summary>
		/// Sorts the elements in a range of elements 
		/// in <see cref="BaseLayerList"/> 
		/// using the specified comparer.
		/// </summary>
		/// <exception cref="ArgumentOutOfRangeException">
		/// <paramref name="index"/> is less than 0. 
		/// 
		/// -or-
		/// <paramref name="count"/> is less than 0.
		/// </exception>
		/// <exception cref="ArgumentException">
		/// <paramref name="index"/> and <paramref name="count"/> do not denote 
		/// a valid range of elements in the <see cref="BaseLayerList"/>.
		/// </exception>
		/// <exception cref="InvalidOperationException">
		/// <paramref name="comparer"/> is <see langword="null"/>, 
		/// and the default comparer <see cref="Comparer.Default"/> 
		/// cannot find implementation of the 
		/// <see cref="IComparable"/> interface 
		/// for one or more elements in 
		/// the <see cref="BaseLayerList"/>.
		/// 
		/// -or-
		/// The implementation of <paramref name="comparer"/> 
		/// caused an error during the sort. For example, 
		/// <paramref name="comparer"/> might not return 0 
		/// when comparing an element with itself.
		/// </exception>
		public virtual void Sort(int index, int count, al::IComparer comparer)
		{
			if (index < 0)
                throw new ArgumentOutOfRangeException("index", index, Context.kvma(23941));
			if (count < 0)
                throw new ArgumentOutOfRangeException("count", count, Context.kvma(23941));
			if (index + count > _data.Count)
                throw new ArgumentException(Context.kvma(64817));

			if (count > 1 && _data.Count > 1)
				Array.Sort(_data.Items, index, count, comparer);
		}
		
		/// <summary>
		/// Returns a new array whose elements are copied from 
		/// the <see cref="BaseLayerList"/>. 
		/// </summary>
		/// <returns>
		/// A one-dimensional <see cref="Array"/> of the same size 
		/// as the <see cref="BaseLayerList"/>, 
		/// with zero-based indexing, 
		/// containing the elements copied from 
		/// the <see cref="BaseLayerList"/>.
		/// </returns>
		public BaseLayer[] ToArray()
		{
			BaseLayer[] items = new BaseLayer[_data.Count];
			Array.Copy(_data.Items, items, _data.Count);
			return items;
		}
		
		/// <summary>
		/// Sets the capacity of the <see cref="BaseLayerList"/> 
		/// to the actual number of elements.
		/// </summary>
		/// <value>
		/// This method can be used to minimize a collection's memory overhead 
		/// if no new elements will be added to the collection.
		/// </value>
		public virtual void TrimToSize()
		{
			// Capacity shrinks to Count, except when the list is empty, where SetCapacity keeps
			// DefaultCapacity slots.
			_data.SetCapacity(_data.Count);
		}
		#endregion
		#endregion
		#region Underlying structure functions
		//! <summary>
		//! Copies values of this instance to the <paramref name="destination"/>.
		//! </summary>
		//! <exception cref="BaseArgumentNullException">
		//! <paramref name="destination"/> is <see langword="null"/>.
		//! </exception>
		public void CopyValuesTo(BaseLayerList destination)
		{
			//! Validates arguments.
			if (destination == null)
				throw new BaseArgumentNullException("destination");
			// Copying a list onto itself is a no-op.
			if (this == destination)
				return;

			//! Calculates dimension.
			int dimension = Count;
			// With equal sizes the values are copied into the layers that already exist, keeping
			// their identity. Otherwise the destination is rebuilt from copies that Add re-parents
			// and renumbers. Both branches assume that no slot is null.
			if (dimension == destination.Count)
			{
				//! Copies values.
				for (int i = 0; i < dimension; ++i)
					_data.Items[i].CopyValuesTo(destination[i]);
			}
			else
			{
				//! Creates asymmetric copy.
				destination.Clear();
				for (int i = 0; i < dimension; ++i)
					destination.Add(new BaseLayer(_data.Items[i]));
			}
		}
		
		//! <summary>
		//! Copies values of the <paramref name="source"/> to this instance.
		//! </summary>
		//! <exception cref="BaseArgumentNullException">
		//! <paramref name="source"/> is <see langword="null"/>.
		//! </exception>
		public void CopyValuesFrom(BaseLayerList source)
		{
			//! Validates arguments.
			if (source == null)
				throw new CyUtil.BaseArgumentNullException("source");
			// Delegates to CopyValuesTo, so both directions follow the same equal-size rule.
			if (this == source)
				return;

			//! Copies.
			source.CopyValuesTo(this);
		}
		#endregion
		#region Service Functions
		/// <summary>
		/// Sets a new owner layout and renumbers every non-null layer from 0, so each LayerIndex
		/// equals its slot again after any step that moved elements without updating them.
		/// </summary>
		internal void SetRange(BaseLayoutProperties lyt)
		{
			_parentLayout = lyt;
			for (int i = 0; i < _data.Count; ++i)
			{
				if (_data.Items[i] != null)
				{
					_data.Items[i].ParentLayout = _parentLayout;
					_data.Items[i].LayerIndex = i;
				}
			}
		}
		
		/// <summary>
		/// Adds the specified elements to the end of 
		/// the <see cref="BaseLayerList"/>. 
		/// </summary>
		private void AddRange(BaseLayer[] array, int count)
		{
			if (count == 0)
				return;
			if (_data.IsUnique)
			{
				for (int i = 0; i < count; ++i)
				{
					EnsureElementIsUnique(array[i]);
					for (int j = 0; j < i; ++j)
						if (array[i] == null ? array[j] == null : array[i].Equals(array[j]))
							throw new NotSupportedException(Context.kvma(65257));
				}
			}
			if (_data.Count + count > _data.Items.Length)
				_data.EnsureCapacity(_data.Count + count);
			// The elements are copied first and re-parented afterwards, so each layer receives the
			// position it now occupies here. Example: with Count 3 and count 2, the new layers get
			// LayerIndex 3 and 4.
			Array.Copy(array, 0, _data.Items, _data.Count, count);
			// Layers taken from another list are moved over to this list's ParentLayout, and that
			// now replaces whatever owner they had before.
			for (int i = _data.Count; i < _data.Count + count; ++i)
			{
				if (_data.Items[i] != null)
				{
					_data.Items[i].ParentLayout = _parentLayout;
					_data.Items[i].LayerIndex = i;
				}
			}
			// Count grows only after the loop, since the loop bound reads _data.Count and would
			// move if it were raised earlier.
			_data.Count += count;
		}

		private void CheckElementsOnUniqueness()
		{
			BaseLayer[] items = _data.Items;
			// Walks from the end and compares each element's first index with its own position:
			// IndexOf returning a smaller index means an equal element sits earlier. Example:
			// items A, B, A; at i = 2 IndexOf(A) is 0, so the check throws. Index 0 is never
			// tested because nothing can come before it.
			for (int i = _data.Count - 1; i > 0; --i)
			{
				if (IndexOf(items[i]) < i)
                    throw new InvalidOperationException(Context.kvma(65039));
			}
		}

		private void EnsureElementIsUnique(BaseLayer value)
		{
			int index = IndexOf(value);
			if (index >= 0)
                throw new NotSupportedException(Context.kvma(65257));
		}

		private void EnsureElementIsUnique(BaseLayer value, int index)
		{
			// Setting a slot to the value already stored there is allowed: IndexOf finds it at the
			// same index, so only an equal element at another position counts as a duplicate.
			int position = IndexOf(value);
			if (position >= 0)
			{
				if (position != index)
                    throw new NotSupportedException(Context.kvma(65257));
			}
		}
		#endregion
	
		#region Additional Classes
		//! <summary>
		//! Represents the data storage type of the collection.
		//! </summary>
		[Serializable]
		[NineRays.Obfuscator.NotObfuscateAttribute]
		private sealed class Data
		{
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public const int DefaultCapacity = 16;

			//! <summary>
			//! Gets or sets the actual elements of the collection.
			//! </summary>
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public BaseLayer[] Items;
			
			//! <summary>
			//! Gets or sets the number of actual elements of the collection.
			//! </summary>
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public int Count;
			
			//! <summary>
			//! Gets or sets a value indicating whether 
			//! the collection is unique. 
			//! </summary>
			[NineRays.Obfuscator.NotObfuscateAttribute]
			public bool IsUnique;

			public Data()
			{
			}
			
			public void VerifyValues(Array array, int arrayIndex)
			{
				if (array == null)
                    throw new ArgumentNullException("array");

				if (array.Rank > 1)
                    throw new ArgumentException(Context.kvma(65363), "array");
				
				// Copying zero elements to index 0 is accepted even into an empty array, which the
				// arrayIndex >= Length check below would otherwise reject.
				if (arrayIndex == 0 && Count == 0)
					return;
				
				if (arrayIndex < 0)
                    throw new ArgumentOutOfRangeException("arrayIndex", arrayIndex, Context.kvma(23941));

				if (arrayIndex >= array.Length)
                    throw new ArgumentException(Context.kvma(66378), "arrayIndex");

				// The destination has to fit every element from arrayIndex on. Example: Count 3
				// into a Length 5 array fails when arrayIndex is 3, since only 2 slots remain.
				if (Count > array.Length - arrayIndex)
                    throw new ArgumentException(Context.kvma(66443), "array");
			}
			
			public void EnsureCapacity(int capacity)
			{
				// Grows geometrically: an empty array jumps to DefaultCapacity (16) and otherwise
				// doubles, but never to less than what is asked for. Example: Length 16 and a
				// request of 40 gives 40; a request of 17 gives 32.
				int newCapacity = 
					Items.Length == 0 ? 
					Data.DefaultCapacity : 
					Items.Length * 2;

				if (newCapacity < capacity)
					newCapacity = capacity;
				SetCapacity(newCapacity);
			}

			public void SetCapacity(int capacity)
			{
				//! Normalizes the capacity.
				if (capacity == Items.Length)
					return;
				// A request for zero leaves DefaultCapacity slots rather than an empty array, so
				// TrimToSize on an empty list makes Capacity 16, not 0. Earlier elements are not
				// copied in this case.
				if (capacity == 0)
				{
					//! Clears the elements so that the garbage collector can reclaim the references.
					Items = new BaseLayer[Data.DefaultCapacity];
					return;
				}

				var newArray = new BaseLayer[capacity];
				// Only the first Count elements carry over; callers make sure the capacity is
				// never below Count, as the Capacity setter does.
				Array.Copy(Items, newArray, Count);
				Items = newArray;
			}
		}
		
		//! <summary>
		//! Supports a simple iteration over a Brivelin collection. 
		//! </summary>
		[Serializable]
		private sealed class Enumerator : IBaseLayerEnumerator, al::IEnumerator
		{
			private readonly Data _data;
			private int _count;
			
			//! <summary>
			//! The index of the current element. 
			//! </summary>
			private int _index;

			/// <summary>
			/// Takes the count at the moment of creation so that MoveNext can tell when elements
			/// have been added or removed.
			/// </summary>
			internal Enumerator(Data data)
			{
				_data = data;
				_count = data.Count;
				// Starts before the first element, as IEnumerator requires.
				_index = -1;
			}

			public BaseLayer Current
			{
				get
				{
					// The check is against the live Count, so a Reset followed by a read before
					// MoveNext throws.
					if (_index < 0 || _index >= _data.Count)
						throw new System.InvalidOperationException(Context.kvma(66521));
					
					return _data.Items[_index];
				}
			}
			object al::IEnumerator.Current
			{
				get
				{
					return Current;
				}
			}
			
			public bool MoveNext()
			{
				// The count taken at creation stands in for a version number. Adding or removing
				// elements makes MoveNext throw, but replacing, sorting or reversing keeps the
				// count and goes undetected.
				if (_count != _data.Count)
					throw new System.InvalidOperationException(Context.kvma(66607));
				// Reads the count taken at creation, which equals the live Count because of the
				// check above.
				return (++_index < _count);
			}
			
			public void Reset()
			{
				_count = _data.Count;
				_index = -1;
			}
		}

		//! <summary>
		//! Represents the read-only collection of layers.
		//! </summary>
		private sealed class ReadOnlyList : BaseLayerList
		{
			public ReadOnlyList(BaseLayoutProperties lyt, Data data) : 
			base(lyt, data)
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
					throw new NotSupportedException(Context.kvma(66666));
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
					throw new NotSupportedException(Context.kvma(66666));
				}
			}
			
			public override BaseLayer this[int index]
			{
				get
				{
					return base[index];
				}
				set
				{
					throw new NotSupportedException(Context.kvma(66666));
				}
			}
			
			public override int Add(BaseLayer value)
			{
				throw new NotSupportedException(Context.kvma(66666));
			}
			
			public override void AddRange(BaseLayerList collection)
			{
				throw new NotSupportedException(Context.kvma(66666));
			}

			public override void AddRange(BaseLayer[] array)
			{
				throw new NotSupportedException(Context.kvma(66666));
			}

			public override void Clear()
			{
				throw new NotSupportedException(Context.kvma(66666));
			}

			public override object Clone()
			{
				BaseLayerList clone = (BaseLayerList) base.Clone();
				// The shallow clone is wrapped again, so a clone of a read-only view is itself
				// read-only but holds its own storage.
				return new ReadOnlyList(clone._parentLayout, clone._data);
			}

			public override void Insert(int index, BaseLayer value)
			{
				throw new NotSupportedException(Context.kvma(66666));
			}

			public override void RemoveAt(int index)
			{
				throw new NotSupportedException(Context.kvma(66666));
			}

			public override void RemoveRange(int index, int count)
			{
				throw new NotSupportedException(Context.kvma(66666));
			}

			public override void Reverse()
			{
				throw new NotSupportedException(Context.kvma(66666));
			}

			public override void Reverse(int index, int count)
			{
				throw new NotSupportedException(Context.kvma(66666));
			}

			public override void Sort()
			{
				throw new NotSupportedException(Context.kvma(66666));
			}

			public override void Sort(al::IComparer comparer)
			{
				throw new NotSupportedException(Context.kvma(66666));
			}

			public override void Sort(int index, int count, al::IComparer comparer)
			{
				throw new NotSupportedException(Context.kvma(66666));
			}

			public override void TrimToSize()
			{
				throw new NotSupportedException(Context.kvma(66666));
			}
		}
		#endregion
	}
}
