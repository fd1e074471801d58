using System;
using System.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Geo2D;
using System.Diagnostics.CodeAnalysis;
using NineRays.Obfuscator;

namespace Brivelin.CyMath.Collections
{
	/// <summary>
	///    An ArrayList-like class for polygons.</summary>
	/// <seealso cref="T:Brivelin.CyMath.Collections.IPoly2List"/>
	/// <seealso cref="T:Brivelin.CyMath.Collections.Poly2List"/>
	[Serializable]
	[SuppressMessage("Microsoft.Design", "CA1034:NestedTypesShouldNotBeVisible")]
	public class Poly2List : IPoly2List
	{
		#region Fields (2)

		[NotObfuscate]
		private readonly Data _data;

		#endregion

		#region Constructors (4)

		/// <summary>
		/// Used only by WrapData, so the wrapper shares an existing Data object instead of copying
		/// it.
		/// </summary>
		private Poly2List(Data data)
		{
			this._data = data;
		}

		/// <summary>
		///   Creates an instance of the <b>Poly2List</b> class.</summary>
		/// <overloads>
		///   Creates an instance of the <b>Poly2List</b> class.</overloads>
		public Poly2List()
		{
			this._data = new Data();
			// Starts with 16 slots. A capacity of 0 given to the other constructor gives an empty
			// array, which grows to 16 on the first Add.
			this._data.Items = new Poly2[Data.DefaultCapacity];
		}

		/// <summary>
		///   Creates an instance of the <b>Poly2List</b> class with the specified
		///   initial <b>Capacity</b>.</summary>
		/// <param name="capacity">
		///   Number of polygons that the new list is initially capable of
		///   storing.</param>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="capacity"/> is less than 0.</exception>
		public Poly2List( int capacity )
		{
			if( capacity < 0 )
				throw new BaseArgumentOutOfRangeException("capacity",
					capacity, Strings.ValueMustBeNonNegative);

			this._data = new Data();
			this._data.Items = new Poly2[capacity];
		}

		/// <summary>
		///   Creates an instance of the <b>Poly2List</b> class containing all
		///   elements of the specified collection, which must implement the
		///   <b>IPoly2List</b><b>IPoly2List</b> interface.</summary>
		/// <param name="collection">
		///   Collection whose elements are copied to the new list.</param>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="collection"/> is<b>null</b>.</exception>
		public Poly2List( Poly2List collection )
		{
			if( collection == null )
				throw new BaseArgumentNullException( "collection" );

			this._data = new Data();
			// The new array is sized exactly to the source, so AddRange below never has to grow
			// it.
			this._data.Items = new Poly2[collection.Count];
			this.AddRange( collection._data.Items, collection.Count );
		}

		/// <summary>
		///   Creates an instance of the <b>Poly2List</b> class containing the
		///   elements of the specified array.</summary>
		/// <param name="array">
		///   Array whose elements are copied to the new list.</param>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="array"/> is<b>null</b>.</exception>
		[SuppressMessage("Microsoft.Usage", "CA2205:UseManagedEquivalentsOfWin32Api")]
		public Poly2List( Poly2[] array )
		{
			if( array == null )
				throw new BaseArgumentNullException( "array" );

			this._data = new Data();
			this._data.Items = new Poly2[array.Length];
			this.AddRange( array, array.Length );
		}

		#endregion

		#region Properties (8)

		/// <summary>
		///   Gets and sets the number of elements that the <b>Poly2List</b> can
		///   contain.</summary>
		/// <value>
		///   Size of internal array in <b>Poly2List</b> object.</value>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   Capacity is set to a value that is less than <b>Count</b>.</exception>
		[SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
		public virtual int Capacity
		{
			get { return this._data.Items.Length; }
			set
			{
				// Capacity cannot drop below Count. Setting it to 0 on an empty list gives 16
				// slots.
				if( value < this._data.Count )
					throw new BaseArgumentOutOfRangeException("value", value,
						Strings.BelowCount);
				this._data.SetCapacity( value );
			}
		}

		/// <summary>
		///   Gets the number of elements actually contained in the
		///   <b>List</b>.</summary>
		/// <value>
		///   A zero-based index into the internal array in
		///   <b>Poly2List</b>.</value>
		public int Count
		{
			get { return this._data.Count; }
		}

		/// <summary>
		///   Gets a value indicating whether the <b>Poly2List</b> has a fixed
		///   size. (Always<b>false</b>)</summary>
		/// <value>
		///   Determines whether or not arbitrary insertions and removals can be
		///   performed from the <b>Poly2List</b>.</value>
		public virtual bool IsFixedSize
		{
			get { return false; }
		}

		/// <summary>
		///   Gets a value indicating whether the <b>Poly2List</b> is read-only.
		///   (Always<b>false</b>)</summary>
		/// <value>
		///   Determines whether or not existing elements in the <b>Poly2List</b>
		///   can be modified.</value>
		public virtual bool IsReadOnly
		{
			get { return false; }
		}

		/// <summary>
		///   Gets a value indicating whether access to the <b>Poly2List</b> is
		///   synchronized (thread-safe). (Always<b>false</b>)</summary>
		/// <value>
		///   Determines whether or not accesses to the <b>Poly2List</b> are
		///   synchronized (thread-safe) or return tty synchronized
		///   wrapper.</value>
		public bool IsSynchronized
		{
			get { return false; }
		}

		/// <summary>
		///   Gets and sets a value indicating whether the <b>Poly2List</b>
		///   prevents insertion of the same instance of <b>Poly2</b> more than
		///   once.</summary>
		/// <value>
		///   Determines whether or not the <b>Poly2List</b> prevents insertion
		///   of the same instance of <b>Poly2</b> more than once.</value>
		/// <exception cref="T:System.InvalidOperationException">
		///   Attempted to set property to <b>true</b>, while the same instance
		///   of <b>Poly2</b> appears twice or more in the list.</exception>
		[SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
		public virtual bool IsUnique
		{
			get { return this._data.IsUnique; }
			set
			{
				// Setting the same value does nothing. Turning uniqueness on first checks the
				// current contents and throws if any reference appears twice. Turning it off never
				// fails.
				if( value == this._data.IsUnique )
					return;

				if( value )
					this.CheckUnique();

				this._data.IsUnique = value;
			}
		}

		/// <summary>
		///   Gets and sets the instance of <b>Poly2</b> located at the
		///   specified index.</summary>
		/// <param name="index">
		///   A zero-based index into the internal array in
		///   <b>Poly2List</b>.</param>
		/// <returns>
		///   The instance of <b>Poly2</b> located at <b>index</b> in
		///   <b>Poly2List</b>.</returns>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="index"/> is not within the range -or-<b>IsUnique</b>
		///   is <b>true</b> and<paramref name="value"/> is already present in a
		///   collection.</exception>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="index"/> is not within the range -or- and new
		///   value is already present in list.</exception>
		/// <seealso cref="P:Brivelin.CyMath.Collections.Poly2List.IsUnique"/>
		public virtual Poly2 this[int index]
		{
			get
			{
				if( index < 0 )
					throw new BaseArgumentOutOfRangeException("index", index,
						Strings.ValueMustBeNonNegative);

				if( index >= this._data.Count )
					throw new BaseArgumentOutOfRangeException("index", index,
						Strings.BeyondCount);

				return this._data.Items[index];
			}
			set
			{
				if( index < 0 )
					throw new BaseArgumentOutOfRangeException("index", index,
						Strings.ValueMustBeNonNegative);

				if( index >= this._data.Count )
					throw new BaseArgumentOutOfRangeException("index", index,
						Strings.BeyondCount);

				// Passing the index lets an element be stored again at its own position without
				// counting as a duplicate.
				if( this._data.IsUnique )
					this.CheckUnique( value, index );

				this._data.Items[index] = value;
			}
		}

		object IList.this[int index]
		{
			get { return this[index]; }
			set { this[index] = (Poly2)value; }
		}

		/// <summary>
		///   Gets an object that can be used to synchronize access to the
		///   <b>Poly2List</b>.</summary>
		/// <value>
		///   An object that can be used to synchronize access to the
		///   <b>Poly2List</b>.</value>
		public object SyncRoot
		{
			// The shared Data object serves as the lock, so a list and its read-only wrapper lock
			// on the same object.
			get { return this._data; }
		}

		#endregion

		#region Methods (45)

		// Public Instance Methods (43) 

		/// <summary>
		///   Adds an instance of <b>Poly2</b> to the end of the <b>Poly2List</b>.</summary>
		/// <param name="value">
		///   The <b>Poly2</b> to be added to the end of the <b>Poly2List</b>. The
		///   value can be<b>null</b>.</param>
		/// <returns>
		///   The <b>ListList</b> index at which the <b>value</b> has been added.</returns>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <b>IsUnique</b> is <b>true</b> and<paramref name="value"/> is already present in a
		///   collection.</exception>
		public virtual int Add( Poly2 value )
		{
			if( this._data.IsUnique )
				this.CheckUnique( value );

			int count = this._data.Count;
			// The list grows only when it is completely full.
			if( count == this._data.Items.Length )
				this._data.EnsureCapacity( count + 1 );

			this._data.Items[count] = value;
			// Returns the index of the new item, then increments Count after the slot has been
			// filled.
			return this._data.Count++;
		}

		int IList.Add( object value )
		{
			return this.Add( (Poly2)value );
		}

		/// <summary>
		///   Adds the elements of another <b>Poly2List</b> to the end of the
		///   current<b>Poly2List</b>.</summary>
		/// <param name="collection">
		///   The <b>Poly2List</b> whose elements should be added to the end of the
		///   current<b>Poly2List</b>.The collection itself cannot be<b>null</b>, but it can
		///   contain<b>null</b>.</param>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <b>IsUnique</b> is <b>true</b> and<paramref name="collection"/> is
		///   already present in a collection.</exception>
		public virtual void AddRange( Poly2List collection )
		{
			if( collection == null )
				throw new BaseArgumentNullException( "collection" );

			this.AddRange( collection._data.Items, collection.Count );
		}

		/// <summary>
		///   Adds the elements of an array to the end of the<b>Poly2List</b>.</summary>
		/// <param name="array">
		///   The array whose elements should be added to the end of the
		///   <b>List</b>.</param>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <b>IsUnique</b> is <b>true</b> and<paramref name="array"/> is
		///   already present in a collection.</exception>
		[SuppressMessage("Microsoft.Usage", "CA2205:UseManagedEquivalentsOfWin32Api")]
		public virtual void AddRange( Poly2[] array )
		{
			if( array == null )
				throw new BaseArgumentNullException( "array" );

			this.AddRange( array, array.Length );
		}

		/// <summary>
		///   Searches a range of elements in the sorted <b>Poly2List</b>
		///   for an element using the specified <b>IComparer</b>
		///   interface.</summary>
		/// <param name="value">
		///   The <b>Object</b> to locate. The value can be<b>null</b>.</param>
		/// <param name="comparer">
		///   The <b>IComparer</b> implementation to use when comparing
		///   elements.-or-<b>null</b> to use the default comparer.</param>
		/// <returns>
		///   The zero-based index of <paramref name="value"/> in the sorted
		///   <b>List</b>,<b>-1</b> if <paramref name="value"/> is not found.</returns>
		/// <exception cref="T:Brivelin.CyUtil.BaseNotSupportedException">
		///   Comparer is null and default comparer for element type
		///   couldn't be found.</exception>
		/// <exception cref="T:System.InvalidCastException">
		///   <paramref name="comparer"/> is <b>null</b>, and the default
		///   comparer <b>Comparer.Default</b> cannot find implementation of
		///   <b>IComparable</b> interface in one or more elements of the
		///   array.</exception>
		/// <seealso cref="M:Brivelin.CyMath.Collections.Poly2List.Sort(System.Collections.IComparer)"/>
		[SuppressMessage("Microsoft.Usage", "CA2205:UseManagedEquivalentsOfWin32Api")]
		public int BinarySearch( Poly2 value, IComparer comparer )
		{
			// Only the first Count slots are searched, so unused capacity is ignored. When the
			// value is not found, the result is the bitwise complement of the insertion point.
			return Array.BinarySearch( this._data.Items, 0, this._data.Count, value, comparer );
		}

		/// <summary>
		///   Searches a range of elements in the sorted <b>Poly2List</b>
		///   for an element using the specified <b>IComparer</b>
		///   interface.</summary>
		/// <param name="index">
		///   The zero-based starting index of the range to search.</param>
		/// <param name="count">
		///   The length of the range to search.</param>
		/// <param name="value">
		///   The <b>Object</b> to locate. The value can be<b>null</b>.</param>
		/// <param name="comparer">
		///   The <b>IComparer</b> implementation to use when comparing
		///   elements.-or-<b>null</b> to use the default comparer.</param>
		/// <returns>
		///   The zero-based index of <paramref name="value"/> in the specified
		///   range of the sorted <b>List</b>,<b>~N</b> if <paramref name="value"/>
		///   is not found, where N indicates the index where it was expected to be found
		///   (0 for the first element, Count for the last element).</returns>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="count"/> or<paramref name="index"/> is
		///   negative<paramref name="index"/> and<paramref name="count"/> do
		///   not specify valid range in<b>Poly2List</b>.</exception>
		/// <exception cref="T:Brivelin.CyUtil.BaseNotSupportedException">
		///   Comparer is null and default comparer for element type
		///   couldn't be found.</exception>
		/// <exception cref="T:System.InvalidCastException">
		///   <paramref name="comparer"/> is <b>null</b>, and the default
		///   comparer <b>Comparer.Default</b> cannot find implementation of
		///   <b>IComparable</b> interface in one or more elements of the
		///   array.</exception>
		/// <seealso cref="M:Brivelin.CyMath.Collections.Poly2List.Sort(System.Collections.IComparer)"/>
		[SuppressMessage("Microsoft.Usage", "CA2205:UseManagedEquivalentsOfWin32Api")]
		public int BinarySearch( int index, int count, Poly2 value, IComparer comparer )
		{
			if( index < 0 )
				throw new BaseArgumentOutOfRangeException( "index", index,
					Strings.ValueMustBeNonNegative );

			if( count < 0 )
				throw new BaseArgumentOutOfRangeException( "count", count,
					Strings.ValueMustBeNonNegative );

			// Written as index plus count, so very large arguments could overflow int before the
			// comparison.
			if( index + count > this._data.Count )
				throw new BaseArgumentException( Strings.OffsetPlusLengthDoesNotSpecifyValidRangeInTheCollection );

			return Array.BinarySearch( this._data.Items, index, count, value, comparer );
		}

		/// <summary>
		///   Removes all elements from the <b>Poly2List</b>.</summary>
		public virtual void Clear()
		{
			if( this._data.Count == 0 )
				return;

			// Nulls the used slots so the list no longer holds references to the removed polygons.
			// Capacity is kept.
			Array.Clear( this._data.Items, 0, this._data.Count );

			this._data.Count = 0;
		}

		/// <summary>
		///   Creates a shallow copy of the <b>Poly2List</b>.</summary>
		/// <returns>
		///   A shallow copy of the<b>Poly2List</b>.</returns>
		public virtual object Clone()
		{
			Poly2List clone = new Poly2List( this._data.Count );

			// Shallow copy: both lists share the same Poly2 instances.
			Array.Copy( this._data.Items, 0, clone._data.Items, 0, this._data.Count );

			clone._data.Count = this._data.Count;
			clone._data.IsUnique = this._data.IsUnique;

			return clone;
		}

		/// <summary>
		///   Determines whether an element is in the <b>Poly2List</b>.</summary>
		/// <param name="value">
		///   The <b>Poly2</b> to locate in the <b>Poly2List</b>. The value can be<b>null</b>.</param>
		/// <returns>
		///   <b>true</b> if <paramref name="value"/> is found in the
		///   <b>Poly2List</b>;<b>false</b> if otherwise.</returns>
		public bool Contains( Poly2 value )
		{
			return this.IndexOf( value ) >= 0;
		}

		bool IList.Contains( object value )
		{
			return this.Contains( (Poly2)value );
		}

		/// <summary>
		///   Creates a copy of the <b>Poly2List</b>.</summary>
		/// <returns>
		///   A deep copy of the<b>Poly2List</b>.</returns>
		[SuppressMessage("Microsoft.Design", "CA1055:UriReturnValuesShouldNotBeStrings")]
		public Poly2List Copy()
		{
			int count = this._data.Count;
			Poly2List copy = new Poly2List( count );
			Poly2[] myArr = this._data.Items;
			Poly2[] arr = copy._data.Items;
			for( int i = 0; i < count; i++ )
			{
				// Null entries stay null. Every other entry is cloned into a separate instance.
				// IsUnique is not carried over.
				if( myArr[i] != null )
					arr[i] = (Poly2)myArr[i].Clone();
			}
			copy._data.Count = count;
			return copy;
		}

		/// <summary>
		///   Copies the entire<b>Poly2List</b> to a one-dimensional
		///   <b>Poly2</b> array.</summary>
		/// <param name="array">
		///   The one-dimensional <b>Poly2</b> array that is the destination of
		///   the elements copied from <b>Poly2List</b>. The array must have
		///   zero-based indexing.</param>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="array"/> is multidimensional -or- the number of
		///   elements in the source <b>ArrayList</b> is greater than the number
		///   of elements that the destination<paramref name="array"/> can
		///   contain.</exception>
		[SuppressMessage("Microsoft.Usage", "CA2205:UseManagedEquivalentsOfWin32Api")]
		public void CopyTo( Poly2[] array )
		{
			((ICollection)this).CopyTo( array, 0 );
		}

		/// <summary>
		///   Copies the entire<b>Poly2List</b> to a one-dimensional
		///   <b>Poly2</b> array, starting at the specified index of the target
		///   array.</summary>
		/// <param name="array">
		///   The one-dimensional <b>Poly2</b> array that is the destination of
		///   the elements copied from <b>Poly2List</b>. The array must have
		///   zero-based indexing.</param>
		/// <param name="arrayIndex">
		///   The zero-based index in<paramref name="array"/> at which copying
		///   begins.</param>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="array"/> is multidimensional -or-the number of
		///   elements in the source <b>ArrayList</b> is greater than the
		///   available space from<paramref name="arrayIndex"/> to the end of
		///   the destination<paramref name="array"/>.</exception>
		[SuppressMessage("Microsoft.Usage", "CA2205:UseManagedEquivalentsOfWin32Api")]
		public void CopyTo( Poly2[] array, int arrayIndex )
		{
			((ICollection)this).CopyTo( array, arrayIndex );
		}

		void ICollection.CopyTo( Array array, int arrayIndex )
		{
			this._data.ValidateCopyToArguments( array, arrayIndex );

			Array.Copy( this._data.Items, 0, array, arrayIndex, this._data.Count );
		}

		/// <summary>
		///   Returns an enumerator that can iterate through a
		///   <b>Poly2List</b>.</summary>
		/// <returns>
		///   An <b>Poly2Enumerator</b> for the entire Poly2List.</returns>
		public IPoly2Enumerator GetEnumerator()
		{
			return new Enumerator( this._data );
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return (IEnumerator)this.GetEnumerator();
		}

		/// <summary>
		///   Searches for the specified <b>Poly2</b> and returns the zero-based
		///   index of the first occurrence within the entire
		///   <b>Poly2List</b>.</summary>
		/// <param name="value">
		///   The <b>Poly2</b> object to locate. The value can be<b>null</b>.</param>
		/// <returns>
		///   The zero-based index of the first occurrence of <paramref name="value"/> within
		///   the entire<b>Poly2List</b>.</returns>
		[SuppressMessage("Microsoft.Usage", "CA2205:UseManagedEquivalentsOfWin32Api")]
		public int IndexOf( Poly2 value )
		{
			int count = this._data.Count;
			Poly2[] items = this._data.Items;

			if( value == null )
			{
				for( int i = 0; i < count; i++ )
				{
					if( items[i] == null )
						return i;
				}

				return -1;
			}

			for( int i = 0; i < count; i++ )
			{
				// Compares with ==, which is reference equality unless Poly2 overloads the
				// operator.
				if( value == items[i] )
					return i;
			}

			return -1;
		}

		int IList.IndexOf( object value )
		{
			return this.IndexOf( (Poly2)value );
		}

		/// <summary>
		///   Inserts an instance of <b>Poly2</b> into the <b>Poly2List</b> at
		///   the specified index.</summary>
		/// <param name="index">
		///   The zero-based index at which<paramref name="value"/> is to be
		///   inserted.</param>
		/// <param name="value">
		///   The <b>Poly2</b> to insert. The value can be<b>null</b>.</param>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="index"/> is less than zero -or-index is greater
		///   than<b>Count</b> -or-<b>IsUnique</b> is <b>true</b> and
		///   <paramref name="value"/> is already present in a
		///   collection.</exception>
		public virtual void Insert( int index, Poly2 value )
		{
			int count = this._data.Count;

			if( index < 0 )
				throw new BaseArgumentOutOfRangeException( "index", index,
					Strings.ValueMustBeNonNegative );

			// An index equal to Count is allowed and appends the item at the end.
			if( index > count )
				throw new BaseArgumentOutOfRangeException( "index", index,
					Strings.BelowCount );

			if( this._data.IsUnique )
				this.CheckUnique( value );

			if( count == this._data.Items.Length )
				this._data.EnsureCapacity( count + 1 );

			// Shifts the tail right by one to open the slot at index.
			if( index < count )
				Array.Copy( this._data.Items, index, this._data.Items, index + 1, count - index );

			this._data.Items[index] = value;
			this._data.Count++;
		}

		void IList.Insert( int index, object value )
		{
			this.Insert( index, (Poly2)value );
		}

		/// <summary>
		///   Returns a read-only<b>Poly2List</b> wrapper.</summary>
		/// <param name="collection">
		///   The<b>Poly2List</b> to wrap.</param>
		/// <returns>
		///   A read-only<b>Poly2List</b> wrapper around<paramref name="collection"/>.</returns>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="collection"/> is<b>null</b>.</exception>
		public static Poly2List ReadOnly( Poly2List collection )
		{
			if( collection == null )
				throw new BaseArgumentNullException( "collection" );

			// The wrapper shares the same Data object as the source list, so later additions and
			// removals on the source show through the read-only view.
			return new WrapData( collection._data );
		}

		/// <summary>
		///   Removes the first occurrence of a specific <b>Poly2</b> from the <b>Poly2List</b>.</summary>
		/// <param name="value">
		///   The <b>Poly2</b> to remove from the <b>Poly2List</b>. The value can be<b>null</b>.</param>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   The <b>Poly2List</b> is read-only -or- the <b>Poly2List</b> has a
		///   fixed size.</exception>
		public void Remove( Poly2 value )
		{
			int index = this.IndexOf( value );

			if( index >= 0 )
				this.RemoveAt( index );
		}

		void IList.Remove( object value )
		{
			this.Remove( (Poly2)value );
		}

		/// <summary>
		///   Removes the element at the specified index of the <b>Poly2List</b>.</summary>
		/// <param name="index">
		///   The zero-based index of the element to remove.</param>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="index"/> is less than zero -or-<paramref name="index"/> is equal to or greater than<b>Count</b>.</exception>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   The <b>Poly2List</b> is read-only -or- the <b>Poly2List</b> has a
		///   fixed size.</exception>
		public virtual void RemoveAt( int index )
		{
			if( index < 0 )
				throw new BaseArgumentOutOfRangeException( "index", index,
					Strings.ValueMustBeNonNegative );

			if( index >= this._data.Count )
				throw new BaseArgumentOutOfRangeException( "index", index,
					Strings.BeyondCount );

			Data data = this._data;
			// Decrements Count first, so that count is now the index of the old last slot.
			int count = --data.Count;
			Poly2[] items = this._data.Items;
			if( index < count )
				Array.Copy( items, index + 1, items, index, count - index );

			// Clears the vacated last slot so the array does not keep a stale reference.
			items[count] = null;
		}

		/// <summary>
		///   Removes a range of elements from the<b>Poly2List</b>.</summary>
		/// <param name="index">
		///   The zero-based starting index of the range of elements to
		///   remove.</param>
		/// <param name="count">
		///   The number of elements to remove.</param>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="index"/> and<paramref name="count"/> do not denote
		///   a valid range of elements in the<b>Poly2List</b>.</exception>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   The <b>Poly2List</b> is read-only -or- the <b>Poly2List</b> has a
		///   fixed size.</exception>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="count"/> or<paramref name="index"/> is
		///   negative.</exception>
		public virtual void RemoveRange( int index, int count )
		{
			if( index < 0 )
				throw new BaseArgumentOutOfRangeException( "index", index,
					Strings.ValueMustBeNonNegative );

			if( count < 0 )
				throw new BaseArgumentOutOfRangeException( "count", count,
					Strings.ValueMustBeNonNegative );

			if( index + count > this._data.Count )
				throw new BaseArgumentException( Strings.OffsetPlusLengthDoesNotSpecifyValidRangeInTheCollection );

			if( count == 0 )
				return;

			// The new count is used both to shift the tail and to mark where clearing starts. For
			// example, with Count 10, index 2 and count 3, the new Count is 7, items 5 to 9 move
			// to 2 to 6, and slots 7 to 9 are cleared.
			this._data.Count -= count;
			if( index < this._data.Count )
				Array.Copy( this._data.Items, index + count,
					this._data.Items, index, this._data.Count - index );

			Array.Clear( this._data.Items, this._data.Count, count );
		}

		/// <summary>
		///   Reverses the order of the elements in the entire <b>Poly2List</b>.</summary>
		public virtual void Reverse()
		{
			if( this._data.Count > 1 )
				Array.Reverse( this._data.Items, 0, this._data.Count );
		}

		/// <summary>
		///   Reverses the order of the elements in the specified range of the
		///   <b>Poly2List</b>.</summary>
		/// <param name="index">
		///   The zero-based starting index of the range to reverse.</param>
		/// <param name="count">
		///   The number of elements in the range to reverse.</param>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="count"/> or<paramref name="index"/> is
		///   negative<paramref name="index"/> and<paramref name="count"/> do
		///   not denote a valid range of elements in the<b>Poly2List</b>.</exception>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   The <b>Poly2List</b> is read-only.</exception>
		public virtual void Reverse( int index, int count )
		{
			if( index < 0 )
				throw new BaseArgumentOutOfRangeException( "index", index,
					Strings.ValueMustBeNonNegative );

			if( count < 0 )
				throw new BaseArgumentOutOfRangeException( "count", count,
					Strings.ValueMustBeNonNegative );

			if( index + count > this._data.Count )
				throw new BaseArgumentException( Strings.OffsetPlusLengthDoesNotSpecifyValidRangeInTheCollection );

			// Ranges of zero or one element are left alone because there is nothing to reorder.
			if( count > 1 && this._data.Count > 1 )
				Array.Reverse( this._data.Items, index, count );
		}

		/// <summary>
		///   Sorts the elements in the entire <b>Poly2List</b>.</summary>
		public virtual void Sort()
		{
			if( this._data.Count > 1 )
				Array.Sort( this._data.Items, 0, this._data.Count );
		}

		/// <summary>
		///   Sorts the elements in the entire <b>Poly2List</b> using the
		///   specified comparer.</summary>
		/// <param name="comparer">
		///   The <b>IComparer</b> implementation to use when comparing
		///   elements.<b>-or-</b><b>null</b> to use the default
		///   comparer.</param>
		public virtual void Sort( IComparer comparer )
		{
			if( this._data.Count > 1 )
				Array.Sort( this._data.Items, 0, this._data.Count, comparer );
		}

		/// <summary>
		///   Sorts the elements in a range of elements in <b>Poly2List</b>
		///   using the specified comparer.</summary>
		/// <param name="index">
		///   The zero-based starting index of the range to sort.</param>
		/// <param name="count">
		///   The length of the range to sort.</param>
		/// <param name="comparer">
		///   The <b>IComparer</b> implementation to use when comparing
		///   elements, or <b>null</b> to use the default
		///   comparer.</param>
		/// <exception cref="T:Brivelin.CyUtil.BaseException">
		///   <paramref name="count"/> or<paramref name="index"/> is
		///   negative<paramref name="index"/> and<paramref name="count"/> do
		///   not specify a valid range in the <b>Poly2List</b>.</exception>
		public virtual void Sort( int index, int count, IComparer comparer )
		{
			if( index < 0 )
				throw new BaseArgumentOutOfRangeException( "index", index,
					Strings.ValueMustBeNonNegative );

			if( count < 0 )
				throw new BaseArgumentOutOfRangeException( "count", count,
					Strings.ValueMustBeNonNegative );

			if( index + count > this._data.Count )
				throw new BaseArgumentException( Strings.OffsetPlusLengthDoesNotSpecifyValidRangeInTheCollection );

			if( count > 1 && this._data.Count > 1 )
				Array.Sort( this._data.Items, index, count, comparer );
		}

		/// <summary>
		///   Copies the elements of the<b>Poly2List</b> to a new
		///   <b>Poly2</b> array.</summary>
		/// <returns>
		///   A <b>Poly2</b> array containing copies of the elements of the
		///   <b>Poly2List</b>.</returns>
		[SuppressMessage("Microsoft.Usage", "CA2205:UseManagedEquivalentsOfWin32Api")]
		public Poly2[] ToArray()
		{
			Poly2[] array = new Poly2[this._data.Count];

			Array.Copy( this._data.Items, array, this._data.Count );

			return array;
		}

		/// <summary>
		///   Sets the capacity to the actual number of elements in the
		///   <b>Poly2List</b>.</summary>
		public virtual void TrimToSize()
		{
			this._data.SetCapacity( this._data.Count );
		}

		/// <summary>
		///   Retrieves the Bounding Box of the list of polygons.</summary>
		/// <returns>
		///   A Two-Dimensional Bounding Box.</returns>
		public BBox2 GetBBox()
		{
			// Starts with an inverted box so the first point sets both corners. For an empty list,
			// or one whose polygons have no points, the returned box keeps MaxValue as its minimum
			// and MinValue as its maximum.
			Vector2 minP = new Vector2(double.MaxValue, double.MaxValue);
			Vector2 maxP = new Vector2(double.MinValue, double.MinValue);
			// A null entry in the list makes the access to p.Points throw here.
			foreach (Poly2 p in this)
				foreach (Vector2 v in p.Points)
				{
					minP.x = (double)Util.Min(minP.x, v.x);
					minP.y = (double)Util.Min(minP.y, v.y);
					maxP.x = (double)Util.Max(maxP.x, v.x);
					maxP.y = (double)Util.Max(maxP.y, v.y);
				}

			return new BBox2(minP, maxP);
		}

		/// <summary>
		///   Rotates all polygon of the list.</summary>
		/// <param name="center">
		///   Point to rotate polygon around.</param>
		/// <param name="angle">
		///   The angle in radians to rotate polygon by.</param>
		public void Rotate(Vector2 center, double angle)
		{
			// Polygons are changed in place. A polygon stored twice is rotated twice.
			foreach (Poly2 p in this)
				p.Rotate(center, angle);
		}

		/// <summary>
		///   Translates all polygon of the list.</summary>
		/// <param name="translation">
		///   Vector to translate polygon by.</param>
		public void Translate(Vector2 translation)
		{
			foreach (Poly2 p in this)
				p.Translate(translation);
		}

		/// <summary>
		///   Call convex hull on this list.</summary>
		/// <returns>
		///   Polygon of the convex hull.</returns>
		public Poly2 ConvexHull()
		{
			Vector2List points = new Vector2List();
			// Points from every polygon are pooled, so one hull covers the whole list.
			foreach (Poly2 poly in this)
				points.AddRange(poly.Points);
			return Poly2.ConvexHull(points);
		}

		/// <summary>
		///   Removes all invalid polygon.</summary>
		public void RemoveInvalidPolygons()
		{
			Poly2List invalid = new Poly2List();

			// Invalid polygons are collected first and removed afterwards, so removing items does
			// not shift indexes during the scan. Remove deletes the first matching reference, so
			// duplicate references are each removed once.
			for (int i = 0; i < this.Count; i++)
				if (!this[i].IsValid)
					invalid.Add(this[i]);

			foreach (Poly2 p in invalid)
				this.Remove(p);
		}


		/// <summary>
		///   Removes all unnecessary points from all polygons.</summary>
		public void RemoveUnnecessaryPoints()
		{
			foreach (Poly2 p in this)
				p.RemoveUnnecessaryPoints();
		}


		/// <summary>
		///   If two polygons are side-by-side with the same winding rule they are
		///   combine to one polygon.</summary>
		public void CombinePolygons()
		{
			// Returns early on an empty list, because the first polygon's winding is read next.
			if (this.Count == 0)
				return;
			// Every polygon is forced to the first polygon's winding before edges are compared, so
			// shared edges match regardless of each polygon's original winding.
			Util.WindingRule winding = this[0].Winding;
			foreach (Poly2 p in this)
			{
				p.Winding = winding;
				// Each polygon's Tag is overwritten with its edge list. Any value a caller stored
				// in Tag is lost.
				p.Tag = p.GetEdges();
			}
			Poly2List usedPolygons = null;
			Poly2List newPolygons = null;
			foreach (Poly2 p1 in this)
			{
				if (usedPolygons != null && usedPolygons.Contains(p1))
					continue;
				foreach (Poly2 p2 in this)
					if (p1 != p2 && (usedPolygons == null || !usedPolygons.Contains(p2)))
					{
						Line2List edges1 = p1.Tag as Line2List;
						Line2List edges2 = p2.Tag as Line2List;
						if (edges1 != null && edges2 != null)
						{
							Line2 edge = null;
							foreach (Line2 l1 in edges1)
							{
								foreach (Line2 l2 in edges2)
									if (l1.NearEqual(l2, true))
									{
										edge = l1;
										break;
									}
								if (edge != null)
									break;
							}
							if (edge != null)
							{
								Poly2 newPoly = new Poly2();
								newPoly.Closed = true;
								int ndx1 = p1.Points.IndexOf(edge.p1, true);
								int ndx2 = p1.Points.IndexOf(edge.p2, true);
								int ndx3 = p2.Points.IndexOf(edge.p1, true);
								int ndx4 = p2.Points.IndexOf(edge.p2, true);
								// The index tests choose which endpoint of the shared edge the
								// copy of p1's points starts from. The second part of the
								// condition treats the wrap from the last point back to point 0 as
								// forward order.
								if (ndx2 > ndx1 || (ndx2 == 0 && ndx1 == p1.Points.Count - 1))
									newPoly.Points.AddRange(p1.Points, ndx2);
								else
									newPoly.Points.AddRange(p1.Points, ndx1);

								if (ndx4 > ndx3 || (ndx4 == 0 && ndx3 == p2.Points.Count - 1))
									newPoly.Points.AddRange(p2.Points, ndx4);
								else
									newPoly.Points.AddRange(p2.Points, ndx3);

								newPoly.RemoveUnnecessaryPoints();
								newPoly.Winding = winding;

								if (newPolygons == null)
									newPolygons = new Poly2List();
								newPolygons.Add(newPoly);
								if (usedPolygons == null)
									usedPolygons = new Poly2List();
								usedPolygons.Add(p1);
								usedPolygons.Add(p2);
								// Stops searching partners for p1 after its first merge.
								break;
							}
						}
					}
			}
			if (usedPolygons != null && newPolygons != null)
			{
				// Removals and additions are applied after both loops finish, because changing the
				// count while the enumerators are running would make MoveNext throw.
				foreach (Poly2 p in usedPolygons)
					this.Remove(p);
				this.AddRange(newPolygons);
			}
		}

		// Private Instance Methods (12) 

		private void AddRange( Poly2[] array, int count )
		{
			if( count == 0 )
				return;

			// With IsUnique set, the first count entries are checked against the current
			// contents and against each other.
			if( this._data.IsUnique )
				for( int i = 0; i < count; i++ )
				{
					this.CheckUnique( array[i] );
					for( int j = 0; j < i; j++ )
						if( array[j] == array[i] )
							throw new BaseNotSupportedException( BaseNotSupportedException.ParameterDuplicated );
				}

			if( this._data.Count + count > this._data.Items.Length )
				this._data.EnsureCapacity( this._data.Count + count );

			// The copy comes after the capacity growth because EnsureCapacity replaces Items.
			Array.Copy( array, 0, this._data.Items, this._data.Count, count );
			this._data.Count += count;
		}

		private void CheckUnique()
		{
			Poly2[] values = this._data.Items;
			// Scans from the last element down to index 1 and throws if any element's first
			// occurrence lies at a lower index. Index 0 needs no check because nothing comes
			// before it. An empty or one-element list passes.
			for( int idx = this._data.Count; --idx > 0; )
				if( this.IndexOf( values[idx] ) < idx )
					throw new InvalidOperationException( Strings.DuplicatedValuesNotAllowed );
		}

		private void CheckUnique( Poly2 value )
		{
			if( this.IndexOf( value ) >= 0 )
				throw new BaseNotSupportedException( BaseNotSupportedException.ParameterDuplicated );
		}

		private void CheckUnique( Poly2 value, int index )
		{
			int idx = this.IndexOf( value );
			if( idx >= 0 && idx != index )
				throw new BaseNotSupportedException( BaseNotSupportedException.ParameterDuplicated );
		}
		#endregion

		#region Nested Types (6)

		#region Nested Classes (5)

		[Serializable, NotObfuscate]
		private sealed class Data
		{
			#region Constants (1)

			[NotObfuscate]
			public const int DefaultCapacity = 16;

			#endregion

			#region Fields (3)

			[NotObfuscate]
			public int Count;

			[NotObfuscate]
			[SuppressMessage("Microsoft.Performance", "CA1819:PropertiesShouldNotReturnArrays")]
			[SuppressMessage("Microsoft.Security", "CA2105:ArrayFieldsShouldNotBeReadOnly")]
			public Poly2[] Items;

			[NotObfuscate]
			public bool IsUnique;

			#endregion

			#region Methods (5)

			// Public Instance Methods (5) 


			[SuppressMessage("Microsoft.Usage", "CA2205:UseManagedEquivalentsOfWin32Api")]
			public void ValidateCopyToArguments(Array array, int arrayIndex)
			{
				if (array == null)
					throw new BaseArgumentNullException( "array" );

				if (array.Rank > 1 )
					throw new BaseArgumentException( Strings.MustBeSingleDimensional, "array" );

				// Copying an empty list to index 0 is allowed even for a zero-length array, which
				// the index check below would otherwise reject.
				if (arrayIndex == 0 && this.Count == 0)
					return;

				if (arrayIndex < 0)
					throw new BaseArgumentOutOfRangeException( "arrayIndex", arrayIndex,
						Strings.ValueMustBeNonNegative );

				// Any non-empty list is rejected when arrayIndex equals the array length. The
				// range check below then covers the remaining cases.
				if (arrayIndex >= array.Length)
					throw new BaseArgumentException( Strings.ArgumentTooBigThanArray, "arrayIndex" );

				if (this.Count > array.Length - arrayIndex)
					throw new BaseArgumentException(
						Strings.RangeTooBigToCopy, "array" );
			}

			public void EnsureCapacity(int min)
			{
				// The array doubles, or starts at 16 when it is empty. If doubling is still too
				// small, min is used. For example, a length of 16 with min 40 gives 40; a length
				// of 16 with min 17 gives 32.
				int newCapacity = (this.Items.Length == 0) ?
					DefaultCapacity : this.Items.Length * 2;

				if (newCapacity < min)
					newCapacity = min;

				SetCapacity(newCapacity);
			}

			public void SetCapacity(int value)
			{
				if (value == this.Items.Length)
					return;

				// A requested capacity of zero allocates the default 16 slots instead of an empty
				// array. A Poly2List therefore never keeps a zero-length array after a SetCapacity
				// call. TrimToSize on an empty list is one way to reach this.
				if (value == 0)
				{
					this.Items = new Poly2[DefaultCapacity];
					return;
				}

				Poly2[] newItems = new Poly2[value];
				// Only the first Count slots are copied. Slots past Count are always null or
				// unused, so nothing is lost.
				Array.Copy(this.Items, newItems, this.Count);
				this.Items = newItems;
			}
			#endregion
		}

		/// <summary>
		/// Walks a snapshot of Count taken when it is created. Reset takes a fresh snapshot.
		/// </summary>
		[Serializable]
		private sealed class Enumerator : IPoly2Enumerator, IEnumerator
		{
			#region Fields (3)

			private readonly Data _data;
			private int _count;
			private int _index;

			#endregion

			#region Constructors (1)

			internal Enumerator( Data list )
			{
				this._data = list;
				this._count = list.Count;
				this._index = -1;
			}

			#endregion

			#region Properties (2)

			public Poly2 Current
			{
				get
				{
					// Checks against the live count, so Current throws before the first MoveNext
					// and after the last one.
					if( this._index < 0 || this._index >= this._data.Count )
						throw new InvalidOperationException(
							Strings.EnumeratorNotStartedOrEnded );

					return this._data.Items[this._index];
				}
			}

			object IEnumerator.Current
			{
				get { return this.Current; }
			}

			#endregion

			#region Methods (3)

			// Public Instance Methods (3) 

			public bool MoveNext()
			{
				// Only a change in Count is detected. Replacing an element through the indexer, or
				// sorting or reversing, keeps Count the same and goes unnoticed by an enumerator
				// already in use.
				if (this._count != this._data.Count)
					throw new InvalidOperationException(
						Strings.CollectionWasModifiedAfterEnumeratorWasInstantiated );

				// The bound is the count captured at creation or Reset, not the live count. A
				// mismatch is caught above before it can matter.
				return ++this._index < this._count;
			}

			public void Reset()
			{
				this._count = this._data.Count;
				this._index = -1;
			}

			#endregion
		}

		/// <summary>
		/// Read-only view over a shared Data object. Every member that changes the list throws.
		/// Methods that are not virtual, such as Rotate, Translate, RemoveInvalidPolygons and
		/// CombinePolygons, are not overridden here.
		/// </summary>
		private sealed class WrapData : Poly2List
		{
			#region Constructors (1)

			public WrapData( Data data )
				: base( data )
			{}

			#endregion

			#region Properties (5)

			public override int Capacity
			{
				get { return base.Capacity; }
				set { throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly ); }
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
				set { throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly ); }
			}

			public override Poly2 this[int index]
			{
				get { return base[index]; }
				set { throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly ); }
			}

			#endregion

			#region Methods (19)

			// Public Instance Methods (19) 

			public override int Add( Poly2 value )
			{
				throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly );
			}

			public override void AddRange( Poly2List collection )
			{
				throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly );
			}

			public override void AddRange( Poly2[] array )
			{
				throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly );
			}

			public override void Clear()
			{
				throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly );
			}

			public override object Clone()
			{
				// The clone gets its own Data, so it stays read-only but no longer follows later
				// changes to the list this wrapper was made from.
				return new WrapData(((Poly2List)base.Clone())._data);
			}

			public override void Insert( int index, Poly2 value )
			{
				throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly );
			}

			public override void RemoveAt( int index )
			{
				throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly );
			}

			public override void RemoveRange( int index, int count )
			{
				throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly );
			}

			public override void Reverse()
			{
				throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly );
			}

			public override void Reverse( int index, int count )
			{
				throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly );
			}

			public override void Sort()
			{
				throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly );
			}

			public override void Sort( IComparer comparer )
			{
				throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly );
			}

			public override void Sort( int index, int count, IComparer comparer )
			{
				throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly );
			}

			public override void TrimToSize()
			{
				throw new BaseNotSupportedException( BaseNotSupportedException.ReadOnly );
			}

			#endregion
		}
		#endregion
		#endregion
	}
}
