namespace Brivelin.CyCore.Collections
{
	using System;
	using System.Collections;
	using System.Runtime.Serialization;
	using Brivelin.PrilaZo.Serialization;
	using NineRays.Obfuscator;



	//------------------------------------------------------------------------
	/// <summary>
	/// Implements a dynamic array of <see cref="Type"/> objects.
	/// Designs according <see cref="ArrayList"/> and .NET 2.0's <see cref="List{T}"/>.
	/// </summary>
	[Serializable()]
	public class TypeList : ITypeList, ITypeCollection, IList, ICollection, IEnumerable, ICloneable
	{
		/// <summary>
		/// The wrapper returned by ReadOnly shares this Data instance, so every change made through
		/// the original list is visible through the wrapper.
		/// </summary>
		[NotObfuscate()]
		private readonly TypeList.Data _data;


		/// <summary>
		/// Used only by the read-only wrapper so that it aliases the same storage instead of
		/// copying it.
		/// </summary>
		private TypeList(Data data)
		{ _data = data; }

		/// <summary>
		/// Initializes a new instance of the TypeList class that is empty
		/// and has the default initial capacity.
		/// </summary>
		public TypeList()
		{
			_data = new Data();
			// Default capacity is Data.DefaultCapacity, 16 slots, allocated up front.
			_data.Items = new Type[Data.DefaultCapacity];
		}

		/// <summary>
		/// Initializes a new instance of the TypeList class that is empty
		/// and has the specified initial capacity.
		/// </summary>
		public TypeList(int capacity)
		{
			if(capacity < 0)
				throw new ArgumentOutOfRangeException("capacity", capacity, "out of range");

			_data = new Data();
			// A capacity of 0 is allowed here and gives an empty array; the first Add then grows
			// it to DefaultCapacity via _IncreaseCapacity.
			_data.Items = new Type[capacity];
		}

		/// <summary>
		/// Initializes a new instance of the TypeList class that
		/// contains elements copied from the specified collection and
		/// has sufficient capacity to accommodate the number of
		/// elements copied.
		/// </summary>
		public TypeList(TypeList collection)
		{
			if(collection == null)
				throw new ArgumentNullException("collection");

			_data = new Data();
			_data.Items = new Type[collection.Count];
			// Only the first Count slots are copied, not the whole backing array of the source.
			_AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Initializes a new instance of the TypeList class that
		/// contains elements copied from the specified array and
		/// has sufficient capacity to accommodate the number of
		/// elements copied.
		/// </summary>
		public TypeList(Type[] array)
		{
			if(array == null)
				throw new ArgumentNullException("array");

			_data = new Data();
			_data.Items = new Type[array.Length];
			_AddRange(array, array.Length);
		}





		/// <summary>
		/// Gets or sets the total number of elements the internal data structure can hold without resizing.
		/// </summary>
		public virtual int Capacity
		{
			get { return _data.Items.Length; }
			set
			{
				// Shrinking below Count would drop items, so it is refused.
				if(value < _data.Count)
					throw new ArgumentOutOfRangeException("value", value, "out of range");

				// Setting 0 on an empty list resets the array to DefaultCapacity slots rather than to length
				// 0.
				_data._SetCapacity(value);
			}
		}

		/// <summary>
		/// Gets the number of elements actually contained in the TypeList.
		/// </summary>
		public int Count
		{ get { return _data.Count; } }

		/// <summary>
		/// Gets a value indicating whether the <see cref="Type"/> has a fixed size.
		/// </summary>
		public virtual bool IsFixedSize
		{ get { return false; } }

		/// <summary>
		/// Gets a value indicating whether the <see cref="Type"/> is read-only.
		/// </summary>
		public virtual bool IsReadOnly
		{ get { return false; } }

		/// <summary>
		/// This member supports the Framework
		/// infrastructure, and is not intended to be used directly from your code.
		/// </summary>
		public bool IsSynchronized
		{ get { return false; } }

		/// <summary>
		/// Gets or sets a value indicating whether all added items must be unique.
		/// </summary>
		public virtual bool IsUnique
		{
			get { return _data.IsUnique; }
			set
			{
				// Turning uniqueness on is checked against existing items first; turning it off
				// never fails.
				if(value == _data.IsUnique)
					return;

				if(value)
					_CheckUniqe();

				_data.IsUnique = value;
			}
		}

		/// <summary>
		/// Gets or sets the element at the specified index.
		/// </summary>
		public virtual Type this[int index]
		{
			get
			{
				if(index < 0)
					throw new ArgumentOutOfRangeException("index", index, "out of range");

				if(index >= _data.Count)
					throw new ArgumentOutOfRangeException("index", index, "no such item");

				return _data.Items[index];
			}
			set
			{
				if(index < 0)
					throw new ArgumentOutOfRangeException("index", index, "out of range");

				if(index >= _data.Count)
					throw new ArgumentOutOfRangeException("index", index, "no such item");

				// The slot being replaced is excluded, so writing the same type back into its own
				// index is allowed.
				if(_data.IsUnique)
					_CheckUniqe(value, index);

				_data.Items[index] = value;
			}
		}

		Object IList.this[int index]
		{
			get { return this[index]; }
			set { this[index] = (Type)value; }
		}

		/// <summary>
		/// Gets an object that can be used to synchronize access to the TypeList.
		/// </summary>
		public object SyncRoot
		{ get { return _data; } }





		/// <summary>
		/// Adds an object to the end of the TypeList.
		/// </summary>
		public virtual int Add(Type value)
		{
			// The duplicate check runs before any growth, so a rejected value leaves the list
			// unchanged.
			if(_data.IsUnique)
				 _CheckUniqe(value);

			Int32 n = _data.Count;

			// Growth doubles the array, so with 16 slots the 17th Add raises capacity to 32.
			if(n == _data.Items.Length)
				_data._IncreaseCapacity(n + 1);

			_data.Items[n] = value;
			// Returns the index of the new item, then increments Count.
			return _data.Count++;
		}

		int IList.Add(Object value)
		{ return Add((Type)value); }

		/// <summary>
		/// Adds the elements of a collection to the end of the TypeList.
		/// </summary>
		public virtual void AddRange(TypeList collection)
		{
			if(collection == null)
				throw new ArgumentNullException("collection");

			_AddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Adds the elements of an array to the end of the TypeList.
		/// </summary>
		public virtual void AddRange(Type[] array)
		{
			if(array == null)
				throw new ArgumentNullException("array");

			_AddRange(array, array.Length);
		}

		/// <summary>
		/// Searches the entire sorted <see cref="TypeList"/> for an
		/// element using the specified <see cref="IComparer"/> object.
		/// </summary>
		public int BinarySearch(Type value, IComparer comparer)
		{ return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer); }

		/// <summary>
		/// Searches a range of elements in the sorted <see cref="TypeList"/>
		/// for an element using the specified <see cref="IComparer"/> object.
		/// </summary>
		public int BinarySearch(int index, int count, Type value, IComparer comparer)
		{
			if(index < 0)
				throw new ArgumentOutOfRangeException("index", index, "out of range");

			if(count < 0)
				throw new ArgumentOutOfRangeException("count", count, "out of range");

			// Together with the two checks above, this ensures the range lies within Count, not
			// merely within the backing array.
			if(index + count > _data.Count)
				throw new ArgumentException("invalid offset length");

			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		/// <summary>
		/// Removes all elements from the <see cref="TypeList"/>.
		/// </summary>
		public virtual void Clear()
		{
			if(_data.Count == 0)
				return;

			// Vacated slots are nulled so the array does not keep references beyond Count.
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}

		/// <summary>
		/// Creates a shallow copy of the <see cref="TypeList"/>.
		/// </summary>
		public virtual Object Clone()
		{
			// Capacity equals Count, so a clone of an empty list starts with a zero-length array.
			TypeList d = new TypeList(_data.Count);

			Array.Copy(_data.Items, 0, d._data.Items, 0, _data.Count);

			d._data.Count    = _data.Count;
			d._data.IsUnique = _data.IsUnique;
			return d;
		}

		/// <summary>
		/// Determines whether an element is in the <see cref="TypeList"/>.
		/// </summary>
		public bool Contains(Type value)
		{ return IndexOf(value) >= 0; }

		bool IList.Contains(Object value)
		{ return Contains((Type)value); }

		/// <summary>
		/// Copies the entire <see cref="TypeList"/> to a one-dimensional
		/// <see cref="Type"/> array.
		/// </summary>
		public void CopyTo(Type[] array)
		{ ((ICollection)this).CopyTo(array, 0); }

		/// <summary>
		/// Copies the entire <see cref="TypeList"/> to a one-dimensional
		/// <see cref="Type"/> array, starting at the specified index of the target array.
		/// </summary>
		public void CopyTo(Type[] array, int arrayIndex)
		{ ((ICollection)this).CopyTo(array, arrayIndex); }

		/// <summary>
		/// This member supports the Framework
		/// infrastructure, and is not intended to be used directly from your code.
		/// </summary>
		void ICollection.CopyTo(Array array, int index)
		{
			_data._CheckCopyTo(array, index);
			Array.Copy(_data.Items, 0, array, index, _data.Count);
		}

		/// <summary>
		/// Returns an enumerator that can iterate through the <see cref="TypeList"/>.
		/// </summary>
		public ITypeEnumerator GetEnumerator()
		{ return new Enumerator(_data); }

		/// <summary>
		/// The cast relies on Enumerator implementing IEnumerator as well as ITypeEnumerator.
		/// </summary>
		IEnumerator IEnumerable.GetEnumerator()
		{ return (IEnumerator)GetEnumerator(); }

		/// <summary>
		/// Searches for the specified <see cref="Type"/> object and returns the zero-based
		/// index of the first occurrence within the entire <see cref="TypeList"/>.
		/// </summary>
		public int IndexOf(Type value)
		{
			Int32  n = _data.Count;
			Type[] a = _data.Items;

			// Null is searched by reference, since Equals cannot be called on a null value.
			if(value == null)
			{
				for(Int32 i = 0; i < n; ++i)
					if(a[i] == null)
						return i;

				return -1;
			}

			for(Int32 i = 0; i < n; ++i)
				if(value.Equals(a[i]))
					return i;

			return -1;
		}

		int IList.IndexOf(Object value)
		{ return IndexOf((Type)value); }

		/// <summary>
		/// Inserts an element into the <see cref="TypeList"/> at the specified index.
		/// </summary>
		public virtual void Insert(Int32 index, Type value)
		{
			Int32 n = _data.Count;

			if(index < 0)
				throw new ArgumentOutOfRangeException("index", index, "out of range");

			if(index > n)
				throw new ArgumentOutOfRangeException("index", index, "no such item");

			// The check runs before the index shift, so a rejected value leaves the list
			// untouched.
			if(_data.IsUnique)
				_CheckUniqe(value);

			if(n == _data.Items.Length)
				_data._IncreaseCapacity(n + 1);

			// Items from index onward move up one slot; inserting at index == Count appends.
			if(index < n)
				Array.Copy(_data.Items, index, _data.Items, index + 1, n - index);

			_data.Items[index] = value;
			++_data.Count;
		}

		void IList.Insert(Int32 index, Object value)
		{ Insert(index, (Type)value); }

		/// <summary>
		/// Returns a read-only <see cref="TypeList"/> wrapper for the specified collection.
		/// </summary>
		public static TypeList ReadOnly(TypeList collection)
		{
			if(collection == null)
				throw new ArgumentNullException("collection");

			// Writes through the wrapper throw, but changes through the original list still show
			// up in it.
			return new ReadOnlyTypeList(collection._data);
		}

		/// <summary>
		/// Removes the first occurrence of a specific object from the <see cref="TypeList"/>.
		/// </summary>
		public void Remove(Type value)
		{
			int n = IndexOf(value);

			if(n >= 0)
				RemoveAt(n);
		}

		void IList.Remove(Object value)
		{ Remove((Type)value); }

		/// <summary>
		/// Removes the element at the specified index of the <see cref="TypeList"/>.
		/// </summary>
		public virtual void RemoveAt(int index)
		{
			if(index < 0)
				throw new ArgumentOutOfRangeException("index", index, "out of range");

			if(index >= _data.Count)
				throw new ArgumentOutOfRangeException("index", index, "no such item");

			var d = _data;
			// Count is decremented first so n is the index of the last old slot, which is nulled
			// after the shift.
			var n = --d.Count;
			var a = d.Items;

			if(index < n)
				Array.Copy(a, index + 1, a, index, n - index);

			a[n] = null;
		}

		/// <summary>
		/// Removes a range of elements from the <see cref="TypeList"/>.
		/// </summary>
		public virtual void RemoveRange(int index, int count)
		{
			if(index < 0)
				throw new ArgumentOutOfRangeException("index", index, "out of range");

			if(count < 0)
				throw new ArgumentOutOfRangeException("count", count, "out of range");

			if(index + count > _data.Count)
				throw new ArgumentException("invalid offset length");

			if(count == 0)
				return;

			// After this, Count is the new length; items after the removed range move down to
			// index. For example, Count 10, index 2, count 3 gives Count 7 and moves 5 items from
			// 5 to 2.
			_data.Count -= count;

			if(index < _data.Count)
				Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);

			// Clears the count slots at the old tail so no stale references remain.
			Array.Clear(_data.Items, _data.Count, count);
		}

		/// <summary>
		/// Reverses the order of the elements in the entire <see cref="TypeList"/>.
		/// </summary>
		public virtual void Reverse()
		{
			if(_data.Count > 1)
				Array.Reverse(_data.Items, 0, _data.Count);
		}

		/// <summary>
		/// Reverses the order of the elements in the specified range.
		/// </summary>
		public virtual void Reverse(int index, int count)
		{
			if(index < 0)
				throw new ArgumentOutOfRangeException("index", index, "out of range");

			if(count < 0)
				throw new ArgumentOutOfRangeException("count", count, "out of range");

			if(index + count > _data.Count)
				throw new ArgumentException("invalid offset length");

			// Ranges of 0 or 1 items are already in their final order.
			if(count > 1 && _data.Count > 1)
				Array.Reverse(_data.Items, index, count);
		}

		/// <summary>
		/// Sorts the elements in the entire <see cref="TypeList"/>.
		/// </summary>
		public virtual void Sort()
		{
			// Without a comparer, Array.Sort needs the items to implement IComparable, which Type
			// instances do not, so this throws for two or more items.
			if(_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count);
		}

		/// <summary>
		/// Sorts the elements in the entire <see cref="TypeList"/> using
		/// the specified <see cref="IComparer"/>.
		/// </summary>
		public virtual void Sort(IComparer comparer)
		{
			if(_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count, comparer);
		}

		/// <summary>
		/// Sorts the elements in a range of elements in <see cref="TypeList"/>
		/// using the specified <see cref="IComparer"/>.
		/// </summary>
		public virtual void Sort(int index, int count, IComparer comparer)
		{
			if(index < 0)
				throw new ArgumentOutOfRangeException("index", index, "out of range");

			if(count < 0)
				throw new ArgumentOutOfRangeException("count", count, "out of range");

			if(index + count > _data.Count)
				throw new ArgumentException("invalid offset length");

			if(count > 1 && _data.Count > 1)
				Array.Sort(_data.Items, index, count, comparer);
		}

		/// <summary>
		/// Copies the elements of the <see cref="TypeList"/> to a new <see cref="Type"/> array.
		/// </summary>
		public Type[] ToArray()
		{
			Type[] d = new Type[_data.Count];

			Array.Copy(_data.Items, d, _data.Count);
			return d;
		}

		/// <summary>
		/// Sets the capacity to the actual number of elements in the <see cref="TypeList"/>,
		/// if that number is less than a threshold value.
		/// </summary>
		public virtual void TrimToSize()
		{ _data._SetCapacity(_data.Count); }

		/// <summary>
		/// Determines whether an element is in the <see cref="TypeList"/>.
		/// </summary>
		/// <param name="value">The object to locate in the <see cref="TypeList"/>.
		/// The value can be null.
		/// </param>
		/// <param name="checkBaseType">If true, check type equality and whether fact that value type
		/// is subclass of one in the list.</param>
		public bool Contains(Type value, bool checkBaseType)
		{
			// Null, or a call without base-type checking, falls back to exact matching.
			if(value == null || !checkBaseType)
				return Contains(value);

			for(Int32 i = 0; i < _data.Count; ++i)
			{
				Type t = _data.Items[i];

				if(t == null)
					continue;

				// IsSubclassOf excludes the type itself, hence the separate Equals test;
				// interfaces a type implements do not count as base types here.
				if(value.Equals(t) || value.IsSubclassOf(t))
					return true;
			}

			return false;
		}





		void _AddRange(Type[] array, Int32 len)
		{
			if(len == 0)
				return;

			// Each value is checked against items already in the list and against the values
			// before it in the same array.
			if(_data.IsUnique)
				for(Int32 i = 0; i < len; ++i)
				{
					_CheckUniqe(array[i]);
					for(Int32 j = 0; j < i; ++j)
						if(array[i] == null ? array[j] == null : array[i].Equals(array[j]))
							throw new NotSupportedException("item already exists");
				}

			// Growth to at least Count + len, or to double the capacity if that is larger.
			if(_data.Count + len > _data.Items.Length)
				 _data._IncreaseCapacity(_data.Count + len);

			Array.Copy(array, 0, _data.Items, _data.Count, len);
			_data.Count += len;
		}

		void _CheckUniqe()
		{
			Type[] a = _data.Items;

			// For each item, an earlier equal item means IndexOf returns a smaller index. Index 0
			// has nothing before it and is skipped.
			for(Int32 i = _data.Count - 1; i > 0; --i)
				if(IndexOf(a[i]) < i)
					throw new InvalidOperationException("cannot change mode because of already exists non-unique entry");
		}

		void _CheckUniqe(Type item)
		{
			if(IndexOf(item) >= 0)
				throw new NotSupportedException("item already exists");
		}

		void _CheckUniqe(Type item, Int32 index)
		{
			int  n = IndexOf(item);

			if(n >= 0 && n != index)
				throw new NotSupportedException("item already exists");
		}




		/// <summary>
		/// I.e., implementation of TypeList.
		/// </summary>
		[Serializable()]
		[ NotObfuscate()]
		sealed class Data : ISerializable
		{
			/// <summary>
			/// Minimum array occupation.
			/// </summary>
			public const Int32 DefaultCapacity = 16;

			/// <summary>
			/// The actual items.
			/// </summary>
			public Type[] Items;

			/// <summary>
			/// Current item count.
			/// </summary>
			public Int32  Count;

			/// <summary>
			/// Indicates whether all items must be unique.
			/// </summary>
			public Boolean IsUnique;


			/// <summary>
			/// Creates new instance.
			/// </summary>
			public Data()
			{}


			/// <summary>
			/// Serialization constructor. See <see cref="GetObjectData"/>.
			/// </summary>
			Data(SerializationInfo info, StreamingContext context)
			{
				Count    = (Int32)info.GetValue("Count", typeof(Int32));
				IsUnique = (Boolean)info.GetValue("IsUnique", typeof(Boolean));
				// An empty list gets DefaultCapacity slots so the first Add does not need to grow right away.
				Items    = new Type[Count == 0 ? DefaultCapacity : Count];

				for(Int32 i = 0; i < Count; ++i)
				{
					String typeName = (String)info.GetValue(i.ToString(), typeof(String));
					// Items are stored as type-name strings, so each one must be resolvable
					// through Type.GetType when deserialized.
					Items[i] = Type.GetType(typeName);
				}
			}


			/// <summary>
			/// Checks whether the entire <see cref="Data"/> can be copied to a one-dimensional <see cref="Array"/>,
			/// starting at the specified index of the target array.
			/// </summary>
			public void _CheckCopyTo(Array array, int index)
			{
				if(array == null)
					throw new ArgumentNullException("array");

				if(array.Rank > 1)
					throw new ArgumentException("multidimensional arrays not supported", "array");

				// An empty list copies into any array at index 0, including a zero-length one.
				if(index == 0 && Count == 0)
					return;

				if(index < 0)
					throw new ArgumentOutOfRangeException("index", index, "out of range");

				if(index >= array.Length)
					throw new ArgumentException("invalid array index", "index");

				if(Count > array.Length - index)
					throw new ArgumentException("invalid array size", "array");
			}


			/// <summary>
			/// Increases the capacity in a sensible way.
			/// </summary>
			public void _IncreaseCapacity(Int32 min)
			{
				// A zero-length array jumps to DefaultCapacity slots; otherwise capacity doubles.
				Int32 c = Items.Length == 0 ? DefaultCapacity : Items.Length * 2;

				//$ Almost never happens.
				if(c < min)
					c = min;

				_SetCapacity(c);
			}


			/// <summary>
			/// Complements managed array upto new capacity, and copies former items.
			/// </summary>
			public void _SetCapacity(Int32 capacity)
			{
				// Capacity 0 is treated as "reset to DefaultCapacity" and skips copying, so it is reached only
				// when Count is 0.
				if(capacity == Items.Length)
					return;

				if(capacity == 0)
				{
					Items = new Type[DefaultCapacity];
					return;
				}

				Type[] a = new Type[capacity];

				Array.Copy(Items, a, Count);
				Items = a;
			}



			/// <summary>
			/// Serialization method.
			/// </summary>
			public void GetObjectData(SerializationInfo info, StreamingContext context)
			{
				info.AddValue("Count", Count);
				info.AddValue("IsUnique", IsUnique);

				for(Int32 i = 0; i < Count; ++i)
					info.AddValue(i.ToString(), Util.GetSmartTypeDescription(Items[i]));
			}
		}




		/// <summary>
		/// Enumerates the elements of a <see cref="TypeList"/>.
		/// </summary>
		[Serializable()]
		sealed class Enumerator : ITypeEnumerator, IEnumerator
		{
			readonly Data  _data;
			      Int32    _count;
			      Int32    _index;


			/// <summary>
			/// Normal constructor.
			/// </summary>
			internal Enumerator(Data data)
			{
				_data  = data;
				// Only a snapshot of Count is taken. Edits that keep the count unchanged, such as
				// a set or Sort, are not detected.
				_count = data.Count;
				_index = -1;
			}


			/// <summary>
			/// The element at the current position of the enumerator.
			/// </summary>
			public Type Current
			{
				get
				{
					// Reads the live Count, so after removals Current throws instead of returning
					// a cleared slot.
					if(_index < 0 || _index >= _data.Count)
						throw new InvalidOperationException("enumeration not started or finished");

					return _data.Items[_index];
				}
			}

			Object IEnumerator.Current
			{ get { return Current; } }


			/// <summary>
			/// Advances the enumerator to the next element of the <see cref="TypeList"/>.
			/// </summary>
			public Boolean MoveNext()
			{
				if(_count != _data.Count)
					throw new InvalidOperationException("collection changed during while enumerating");

				// Past the end, _index keeps increasing and MoveNext keeps returning false.
				return ++_index < _count;
			}


			/// <summary>
			/// Sets the enumerator to its initial position, which is before the first element.
			/// </summary>
			public void Reset()
			{ _count = _data.Count; _index = -1; }
		}




		/// <summary>
		/// Read-only, fixed size wrapper for <see cref="TypeList"/>.
		/// </summary>
		sealed class ReadOnlyTypeList : TypeList
		{
			/// <summary>
			/// Creates new instance.
			/// </summary>
			public ReadOnlyTypeList(TypeList.Data data) : base(data)
			{}


			public override int Capacity
			{
				get { return base.Capacity; }
				set { throw new NotSupportedException(); }
			}

			public override bool IsFixedSize
			{ get { return true; } }

			public override bool IsReadOnly
			{ get { return true; } }

			public override bool IsUnique
			{
				get { return base.IsUnique; }
				set { throw new NotSupportedException(); }
			}

			public override Type this[int index]
			{
				get { return base[index]; }
				set { throw new NotSupportedException(); }
			}

			public override int Add(Type value)
			{ throw new NotSupportedException(); }

			public override void AddRange(TypeList collection)
			{ throw new NotSupportedException(); }

			public override void AddRange(Type[] array)
			{ throw new NotSupportedException(); }

			public override void Clear()
			{ throw new NotSupportedException(); }

			/// <summary>
			/// Clones the shared data into a new wrapper, so the clone is read-only and no longer
			/// tied to the original list.
			/// </summary>
			public override Object Clone()
			{ return new ReadOnlyTypeList(((TypeList)base.Clone())._data); }

			public override void Insert(Int32 index, Type value)
			{ throw new NotSupportedException(); }

			public override void RemoveAt(int index)
			{ throw new NotSupportedException(); }

			public override void RemoveRange(int index, int count)
			{ throw new NotSupportedException(); }

			public override void Reverse()
			{ throw new NotSupportedException(); }

			public override void Reverse(int index, int count)
			{ throw new NotSupportedException(); }

			public override void Sort()
			{ throw new NotSupportedException(); }

			public override void Sort(IComparer comparer)
			{ throw new NotSupportedException(); }

			public override void Sort(int index, int count, IComparer comparer)
			{ throw new NotSupportedException(); }

			public override void TrimToSize()
			{ throw new NotSupportedException(); }
		}
	}
}
