 /*
  * Keeps IFileTypeDescription references in a growable, array-backed list, with an optional mode
  * that rejects duplicates. All storage lives in a nested Data object holding the array, the used
  * count and the uniqueness flag. The list, its enumerators and any read-only view made by
  * ReadOnly share that same Data, so changes to the list show through them. Growth doubles the
  * array, and removals shift items left and clear the freed slots. Equality everywhere is
  * reference equality through IndexOf, and IncludesExtension asks each stored description whether
  * it covers a given extension.
  */
 using System;
using System.Collections;
using System.Diagnostics.CodeAnalysis;
using NineRays.Obfuscator;

namespace Brivelin.PrilaZo.IO
{
	[Serializable()]
	public class FileTypeDescriptionList : IFileTypeDescriptionList, IList, ICloneable
	{
		
		/// <summary>
		/// Readonly, so every view created over this Data keeps seeing this list's later changes.
		/// </summary>
		[NotObfuscate]
		readonly Data _data;
		
		#region Constructors

		
		/// <summary>
		/// Wraps existing storage without copying; ReadOnlyList uses this to share the original
		/// list's Data.
		/// </summary>
		private FileTypeDescriptionList (Data data)
		{
			_data = data;
		}
		
		

		public FileTypeDescriptionList () 
		{
			this._data = new Data();
            // Starts at DefaultCapacity, so the first 16 adds never reallocate.
            this._data.Items = new IFileTypeDescription[Data.DefaultCapacity];
		}		
		
		

		public FileTypeDescriptionList (int capacity) 
		{
			if (capacity < 0)
            {
				throw new BaseArgumentOutOfRangeException("capacity",  capacity, "Non-negative number required.");
            }

			this._data = new Data();
			// A capacity of 0 is allowed; the first Add then grows the array to DefaultCapacity,
			// 16, through EnsureCapacity.
			this._data.Items = new IFileTypeDescription[capacity];
		}		

		
		public FileTypeDescriptionList (FileTypeDescriptionList collection) 
		{
			if (collection == null)
            {
				throw new BaseArgumentNullException("collection");
            }

			this._data = new Data();
			// The new array is exactly the source's Count, so AddRange never has to grow it.
			// IsUnique is not carried over, so the copy starts non-unique and no duplicate check
			// runs.
			this._data.Items = new IFileTypeDescription[collection.Count];
			this.AddRange (collection._data.Items, collection.Count);
		}
		
		public FileTypeDescriptionList(IFileTypeDescription[] array) 
		{
			if (array == null)
            {
				throw new BaseArgumentNullException("array");
            }

			this._data = new Data();
			// Sized to the array so AddRange copies without regrowing; null entries are copied as
			// they are.
			this._data.Items = new IFileTypeDescription[array.Length];
			this.AddRange (array, array.Length);
		}
#endregion

		#region Public Properties

		
		public  virtual Int32 Capacity 
		{
			get
			{
				return this._data.Items.Length;
			}
			set 
			{
				// Capacity may not drop below Count. Setting it to 0 on an empty list yields 16
				// slots, because SetCapacity treats 0 as DefaultCapacity.
				if (value < this._data.Count)
				{
					throw new BaseArgumentOutOfRangeException("Capacity", value, "New capacity cannot be less than Count.");
				}

				this._data.SetCapacity(value);
			}
		}
		
		
		public  Int32 Count 
		{
			get 
			{
				return this._data.Count;
			}
		}
		
		public virtual Boolean IsFixedSize 
		{
			get 
			{
				return false;
			}
		}
		
		
		public virtual Boolean IsReadOnly 
		{
			get 
			{
				return false;
			}
		}
		

		public  Boolean IsSynchronized 
		{
			get 
			{
				return false;
			}
		}
		
		

		public virtual Boolean IsUnique
		{
			get 
			{
				return _data.IsUnique;
			}
			set 
			{
				// Turning uniqueness on scans the current items first; if a duplicate exists, the
				// exception leaves the flag off.
				if (value == _data.IsUnique)
					return;
				
				if (value)
					this._VerifyUnique ();
				
				_data.IsUnique = value;
			}
		}
		

		public virtual IFileTypeDescription this[Int32 index] 
		{
			get 
			{
				if (index < 0)
                {
					throw new BaseArgumentOutOfRangeException("index", index, "Non-negative number required.");
                }
				
				if (index >= _data.Count)
                {
					throw new BaseArgumentOutOfRangeException("index", index, "Index was out of range. Must be non-negative and less than the size of the collection.");
                }

				return this._data.Items[index];
			}
			set 
			{
				if (index < 0)
                {
					throw new BaseArgumentOutOfRangeException("index", index, "Non-negative number required.");
                }
				
				if (index >= _data.Count)
                {
					throw new BaseArgumentOutOfRangeException("index", index, "Index was out of range. Must be non-negative and less than the size of the collection.");
                }

				// The index is passed so that storing an item at the slot it already occupies is
				// not treated as a duplicate.
				if (_data.IsUnique)
					this._Validate (value, index);

				this._data.Items[index] = value;
			}
		}
		
		
		object IList.this[Int32 index] 
		{
			get 
			{
				return this[index];
			}
			set 
			{
				this[index] = (IFileTypeDescription)value;
			}
		}

		
		public  Object SyncRoot 
		{
			get 
			{
				// Returns the shared Data, so a read-only view and its source lock on the same
				// object.
				return _data;
			}
		}
		#endregion

		#region Public Methods

		public virtual Int32 Add (IFileTypeDescription value)
		{
			// The duplicate check runs before any change, so a rejected item leaves the list
			// unchanged.
			if (_data.IsUnique)
				this._Validate (value);
			
			int count = _data.Count;

			if (count == _data.Items.Length)
				_data.EnsureCapacity (count + 1);

			_data.Items[count] = value;

            // Returns the index the item was stored at, which is the old Count: with 3 items the
            // new one lands at 3, 3 is returned, and Count becomes 4.
            return _data.Count++;
		}
		
		Int32 IList.Add (Object value) 
		{
			return this.Add ((IFileTypeDescription)value);
		}
		
		public virtual void AddRange (FileTypeDescriptionList collection)
		{
			if (collection == null)
            {
				throw new BaseArgumentNullException("collection");
            }

			this.AddRange (collection._data.Items, collection.Count);
		}


		public virtual void AddRange (IFileTypeDescription[] array)
		{
			if (array == null)
            {
				throw new BaseArgumentNullException("array");
            }

			this.AddRange (array, array.Length);
		}

		public Int32 BinarySearch (IFileTypeDescription value, IComparer comparer)
		{
            // Searches only the used slots. Per Array.BinarySearch, that range must already be
            // sorted by the same comparer, and a miss returns the bitwise complement of the
            // insertion point.
            return Array.BinarySearch(_data.Items, 0, this._data.Count, value, comparer);
		}

		
		public Int32 BinarySearch (Int32 index, Int32 count, IFileTypeDescription value, IComparer comparer)
		{
			if (index < 0) 
					throw new BaseArgumentOutOfRangeException("index", index, "Non-negative number required.");

			if (count < 0) 
				throw new BaseArgumentOutOfRangeException("count", count, "Non-negative number required.");

			// Rejects a range that runs past Count, for example index 8 with count 3 on a 10-item
			// list.
			if (index + count > this._data.Count)
				throw new ArgumentException("index and count exceed length of list.");

            return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}
		
		public virtual void Clear ()
		{
			if (this._data.Count == 0)
				return;

            // Clearing the used slots drops their references while keeping the array's capacity.
            Array.Clear(this._data.Items, 0, this._data.Count);
			this._data.Count = 0;
		}
		
		public virtual Object Clone ()
		{
			// The clone gets an array exactly Count long and its own Data, so later changes to
			// either list do not affect the other; the elements themselves are shared references.
			var clone = new FileTypeDescriptionList (this._data.Count);

            Array.Copy(this._data.Items, 0, clone._data.Items, 0, this._data.Count);
			
			clone._data.Count = this._data.Count;
			clone._data.IsUnique = this._data.IsUnique;
            
            return clone;
		}

		public Boolean Contains (IFileTypeDescription value)
		{
			return this.IndexOf (value) >= 0;
		}

		Boolean IList.Contains (Object value)
		{
			return this.Contains ((IFileTypeDescription)value);
		}
		
		public void CopyTo (IFileTypeDescription[] array)
		{
			((ICollection)this).CopyTo (array, 0);
		}

		public void CopyTo (IFileTypeDescription[] array, Int32 arrayIndex)
		{
			((ICollection)this).CopyTo (array, arrayIndex);
		}

		void ICollection.CopyTo (Array array, Int32 arrayIndex)
		{
			// Argument checks live on Data, so both typed CopyTo overloads and this one follow the
			// same rules.
			_data.VerifyCopyToArgs (array, arrayIndex);
            Array.Copy(_data.Items, 0, array, arrayIndex, this._data.Count);
		}

		
		
		
		public IFileTypeDescriptionEnumerator GetEnumerator ()
		{
			// The enumerator captures the Data and its current Count; MoveNext decides what counts
			// as a change.
			return new Enumerator(this._data);
		}
		
		IEnumerator IEnumerable.GetEnumerator ()
		{
			return (IEnumerator)this.GetEnumerator ();
		}

		public Int32 IndexOf (IFileTypeDescription value)
		{
		    int count = _data.Count;
		    IFileTypeDescription[] items = _data.Items;

            // A null value finds the first null slot. Otherwise items are matched by reference,
            // since == on an interface type compares references.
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
				if (value == items[i])
					return i;
            }

		    return -1;
		}

		Int32 IList.IndexOf (Object value)
		{
			return this.IndexOf ((IFileTypeDescription)value);
		}
		

		public virtual void Insert (Int32 index, IFileTypeDescription value)
		{
			int count = _data.Count;
			
			if (index < 0)
            {
				throw new BaseArgumentOutOfRangeException("index",  index, "Non-negative number required.");
            }
			
			// index may equal Count, which appends at the end.
			if (index > count)
            {
				throw new BaseArgumentOutOfRangeException("index",  index, "Index must be within the bounds of the List.");
            }

			if (this._data.IsUnique)
				this._Validate (value);

			// Growth happens before the shift, so there is always a free slot at Count for the
			// moved tail.
			if (count == _data.Items.Length)
				_data.EnsureCapacity(count + 1);
			
			if (index < count) 
			{
                // Moves items index..Count-1 one slot right: inserting at 1 into 4 items copies 3
                // items from [1..3] to [2..4].
                Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
			}

			this._data.Items[index] = value;
			
			this._data.Count++;
		}
		
		void IList.Insert (Int32 index, Object value)
		{
			this.Insert (index, (IFileTypeDescription)value);
		}
		
		[SuppressMessage("Microsoft.Design", "CA1019")]
		public static FileTypeDescriptionList ReadOnly (FileTypeDescriptionList collection)
		{
			if (collection == null)
            {
				throw new BaseArgumentNullException("collection");
            }

			// The view shares this list's Data, so it reflects later changes to the source while
			// refusing changes of its own.
			return new ReadOnlyList(collection._data);
		}
		

		public void Remove (IFileTypeDescription value)
		{
			int index = this.IndexOf (value);
			if (index >= 0) 
				this.RemoveAt (index);
		}
		
		void IList.Remove (Object value)
		{
			this.Remove ((IFileTypeDescription)value);
		}
		

		public virtual void RemoveAt (Int32 index)
		{
			if (index < 0)
            {
				throw new BaseArgumentOutOfRangeException("index",  index, "Non-negative number required.");
            }
			
			if (index >= _data.Count)
            {
				throw new BaseArgumentOutOfRangeException("index",  index, "Index was out of range. Must be non-negative and less than the size of the collection.");
            }

			Data data = _data;
			int last, count = data.Count - 1;
			// Count is lowered first, so last is the index of the old final item. Removing index 1
			// from 5 items copies [2..4] to [1..3] and then clears slot 4.
			data.Count = count;
			last = count;

			IFileTypeDescription[] items = _data.Items;
			if (index < last) 
			{
                Array.Copy(items, index + 1, items, index, last - index);
			}
			
			// Clearing the vacated last slot releases its reference.
			items[last] = null;
		}
		

		public virtual void RemoveRange (Int32 index, Int32 count)
		{
			if (index < 0)
            {
				throw new BaseArgumentOutOfRangeException("index",  index, "Non-negative number required.");
            }
			
			if (count < 0)
            {
				throw new BaseArgumentOutOfRangeException("count",  count, "Non-negative number required.");
            }

			if (index + count > _data.Count)
            {
				throw new ArgumentException("index and count exceed length of list.");
            }

			if (count == 0) 
				return;

			// With 10 items, index 2 and count 3: Count becomes 7, items [5..9] move to [2..6],
			// and slots [7..9] are cleared.
			_data.Count -= count;
			if (index < this._data.Count) 
			{
                Array.Copy(_data.Items, index + count, this._data.Items, index, this._data.Count - index);
			}

            Array.Clear(_data.Items, this._data.Count, count);
		}
		
		public virtual void Reverse ()
		{
			if (_data.Count > 1)
			{
                Array.Reverse(this._data.Items, 0, this._data.Count);	
			}
		}
		
		public virtual void Reverse (Int32 index, Int32 count)
		{
            if (index < 0)
            {
            	throw new BaseArgumentOutOfRangeException("index",  index, "Non-negative number required.");
            }
			
            if (count < 0)
            {
                throw new BaseArgumentOutOfRangeException("count",  count, "Non-negative number required.");
            }
			
            if (index + count > _data.Count)
            {
                throw new ArgumentException("index and count exceed length of list.");
            }
			
            if (count > 1 && this._data.Count > 1)
            {
                Array.Reverse(_data.Items, index, count);	
            }
		}

		public virtual void Sort ()
		{
            if (_data.Count > 1)
            {
                // With no comparer, Array.Sort relies on the elements' own IComparable
                // implementation.
                Array.Sort(_data.Items, 0, _data.Count);
            }
		}

		public virtual void Sort (IComparer comparer)
		{
            if (_data.Count > 1)
			{
                Array.Sort(_data.Items, 0, _data.Count, comparer);
			}
		}
		

		public virtual void Sort (Int32 index, Int32 count, IComparer comparer)
		{
			if (index < 0)
            {
				throw new BaseArgumentOutOfRangeException("index",  index, "Non-negative number required.");
            }
			
			if (count < 0)
            {
				throw new BaseArgumentOutOfRangeException("count",  count, "Non-negative number required.");
            }
			
			if (index + count > _data.Count)
            {
				throw new ArgumentException("index and count exceed length of list.");
            }

	        if (count > 1 && _data.Count > 1)
			{
                Array.Sort(_data.Items, index, count, comparer); 	
			}
		}

		public IFileTypeDescription[] ToArray ()
		{
			var array = new IFileTypeDescription[_data.Count];
            Array.Copy(_data.Items, array, _data.Count);
            return array;
		}
		

		public virtual void TrimToSize ()
		{
			// Shrinks the array to Count; an empty list gets DefaultCapacity slots rather than
			// none, as SetCapacity maps 0 to 16.
			_data.SetCapacity (this._data.Count);
		}
		#endregion

		#region Other Methods
		public Boolean IncludesExtension (String extension)
		{
            int count = _data.Count;
		    IFileTypeDescription[] items = _data.Items;

            for (int i = 0; i < count; i++)
		    {
                // Null entries are skipped, and the search stops at the first description that
                // reports the extension.
                if (items[i] != null)
		        {
                    if (items[i].IncludesExtension(extension))
		                return true;
		        }
		    }
		    return false;
		}
		#endregion

		#region Internal methods implementation
        /// <summary>
        /// Shared by the constructors and the public AddRange overloads. count is how many leading
        /// entries of items to append, which lets a source list pass its backing array without its
        /// unused tail.
        /// </summary>
        void AddRange(IFileTypeDescription[] items, int count)
		{
			if (count == 0)
				return;

			// All checks run before anything is copied, and each incoming item is compared with
			// the items already stored. A rejected item therefore leaves the list as it was.
			if (this._data.IsUnique)
            {
                for (int i = 0; i < count; i++)
			        _Validate (items[i]);
            }

			// Grows by at least the needed amount: 16 slots holding 10 items plus 30 new ones
			// becomes max(32, 40) = 40.
			if (this._data.Count + count > _data.Items.Length)
				_data.EnsureCapacity (this._data.Count + count);

            Array.Copy(items, 0, _data.Items, _data.Count, count);

			this._data.Count += count;
		}

		/// <summary>
		/// Walks from the end down to index 1. If IndexOf finds an item before its own position, an
		/// earlier equal reference exists. Index 0 needs no check because nothing precedes it.
		/// </summary>
		void _VerifyUnique ()
		{
			IFileTypeDescription[] items = this._data.Items;

			for (Int32 i = this._data.Count - 1; i > 0; i--)
			{
				if (this.IndexOf (items[i]) < i)
                {
                    throw new InvalidOperationException("Can not change the list to a unique list because the list contains duplicate elements.");
                }
			}
		}

		void _Validate (IFileTypeDescription value)
		{
			if (this.IndexOf (value) >= 0)
            {
                throw new NotSupportedException("Can not add duplicate elements to a unique list.");
            }
		}

        /// <summary>
        /// Passes when the value is absent or is found only at index itself.
        /// </summary>
        void _Validate(IFileTypeDescription value, int index)
		{
			int existing = this.IndexOf (value);
            if (existing >= 0 && existing != index)
            {
                throw new NotSupportedException("Can not add duplicate elements to a unique list.");
            }
		}
		#endregion

		#region Data Wrapper

		[Serializable()]
		[NotObfuscate]
		sealed class Data 
		{
			/// <summary>
			/// Used both as the first growth size and as the size SetCapacity substitutes for 0.
			/// </summary>
			[NotObfuscate]
			public const Int32 DefaultCapacity = 16;

			/// <summary>
			/// Backing array; only the first Count slots hold list items, and the slots after them
			/// are null.
			/// </summary>
			[NotObfuscate]
			public IFileTypeDescription[] Items; 

			[NotObfuscate]
			public Int32 Count;

			[NotObfuscate]
			public Boolean IsUnique;

			public void VerifyCopyToArgs (Array array, Int32 arrayIndex) 
			{
				if (array == null)
                {
					throw new BaseArgumentNullException("array");
                }

				if (array.Rank > 1)
                {
					throw new ArgumentException("Not a single dimension array.", "array");
                }
				
				// An empty list copied at index 0 is accepted even into a zero-length array, which
				// the later arrayIndex check would otherwise reject.
				if (arrayIndex == 0 && Count == 0)
					return;

				if (arrayIndex < 0)
                {
					throw new BaseArgumentOutOfRangeException("arrayIndex", arrayIndex, "Non-negative number required.");
                }
				
				if (arrayIndex >= array.Length)
                {
					throw new ArgumentException("arrayIndex must be less than the length of array.", "arrayIndex");
                }
				
				// Needs Count free slots from arrayIndex on: 5 items into an array of length 10 at
				// index 6 fails because only 4 slots remain.
				if (Count > array.Length - arrayIndex)
                {
					throw new ArgumentException("The number of elements in the collection exceeds the capacity between arrayIndex and the end of the array.", "array");
                }
			}

			public void EnsureCapacity (Int32 capacity) 
			{
				// Doubles the current length, or starts at 16 from an empty array, and uses
				// capacity instead when doubling is not enough.
				int newCapacity = (Items.Length == 0 ? DefaultCapacity : Items.Length * 2);

				if (newCapacity < capacity)
				{
					newCapacity = capacity;
				}
				SetCapacity (newCapacity);
			}

			public void SetCapacity (Int32 capacity) 
			{
				if (capacity == Items.Length) 
					return;

				// 0 is never kept as a capacity; it is replaced by DefaultCapacity.
				if (capacity == 0) 
				{
					Items = new IFileTypeDescription[DefaultCapacity];
					return;
				}

				IFileTypeDescription[] newItems = new IFileTypeDescription[capacity];
                // Only the first Count items move to the new array; callers pass a capacity of at
                // least Count.
                Array.Copy(Items, newItems, Count);
				Items = newItems;
			}

		}
		#endregion

		#region Enumerator Implementation
		[Serializable()]
		sealed class Enumerator : IFileTypeDescriptionEnumerator, IEnumerator
		{
			private readonly Data _data;

			/// <summary>
			/// Count when the enumerator was made or last Reset; MoveNext compares it with the live
			/// Count.
			/// </summary>
			private Int32 _count;
			

			/// <summary>
			/// Starts before the first item, so the first MoveNext moves to 0.
			/// </summary>
			private Int32 _index;

			internal Enumerator (Data data)
            {
				this._data = data;
				this._count = data.Count;
				this._index = -1;
			}

			public IFileTypeDescription Current 
			{
				get 
				{
					// Checks against the live Count, so reading before MoveNext, after the end or
					// after items were removed throws.
					if (_index < 0 || _index >= _data.Count)
                    {
						throw new InvalidOperationException("Enumerator is not valid.");
                    }
					
					return _data.Items [_index];
				}
			}
			
			Object IEnumerator.Current 
			{
				get 
				{

					return Current;
				}
			}
			
			public Boolean MoveNext ()
            {
				// Only a change in Count is detected; replacing an item through the indexer, or
				// sorting, keeps Count the same and does not stop the enumeration.
				if (_count != _data.Count)
                {
					throw new InvalidOperationException("List has changed since Enumerator was created.");
                }
				
				return (++_index < _count);
			}

			public void Reset ()
			{
				_count = _data.Count;
				_index = -1;
			}

		}
		#endregion

		#region ReadOnly FileTypeDescriptionList
		/// <summary>
		/// Every mutating member throws NotSupportedException while reads go to the shared Data.
		/// The base Remove reaches the overridden RemoveAt, so it also throws when the item is
		/// present.
		/// </summary>
		sealed class ReadOnlyList : FileTypeDescriptionList 
		{
			public ReadOnlyList (FileTypeDescriptionList.Data data) : base (data)
			{
			}
			
			public override Int32 Capacity
			{
				get 
				{
					return base.Capacity;
				}
				set 
				{
					throw new NotSupportedException("This is a read-only version.");
				}
			}
			
			public override Boolean IsFixedSize 
			{
				get 
				{
					return true;
				}
			}
			
			
			public override Boolean IsReadOnly 
			{
				get 
				{
					return true;
				}
			}
			
			
			public override Boolean IsUnique
			{
				get 
				{
					return base.IsUnique;
				}
				set 
				{
					throw new NotSupportedException("This is a read-only version.");
				}
			}
			
			
			public override IFileTypeDescription this[Int32 index] 
			{
				get 
				{
					return base[index];
				}
				set 
				{
					throw new NotSupportedException("This is a read-only version.");
				}
			}
			
			
			public override Int32 Add (IFileTypeDescription value)
			{
				throw new NotSupportedException("This is a read-only version.");
			}
			
			public override void AddRange (FileTypeDescriptionList collection)
			{
				throw new NotSupportedException("This is a read-only version.");
			}
			
			
			public  override void AddRange (IFileTypeDescription[] array)
			{
				throw new NotSupportedException("This is a read-only version.");
			}
			
			
			public override void Clear ()
			{
				throw new NotSupportedException("This is a read-only version.");
			}
			
			
			public override Object Clone ()
			{
				// base.Clone builds a separate modifiable list with its own copy of the items.
				// That copy's Data is wrapped read-only, so the clone no longer tracks the source.
				return new ReadOnlyList (((FileTypeDescriptionList)base.Clone ())._data);
			}
			
			
			public  override void Insert (Int32 index, IFileTypeDescription value)
			{
				throw new NotSupportedException("This is a read-only version.");
			}
			
			
			public  override void RemoveAt (Int32 index)
			{
				throw new NotSupportedException("This is a read-only version.");
			}
			
			
			public  override void RemoveRange (Int32 index, Int32 count)
			{
				throw new NotSupportedException("This is a read-only version.");
			}
			
			
			public  override void Reverse ()
			{
				throw new NotSupportedException("This is a read-only version.");
			}
			
			
			public  override void Reverse (Int32 index, Int32 count)
			{
				throw new NotSupportedException("This is a read-only version.");
			}
			
			
			public  override void Sort ()
			{
				throw new NotSupportedException("This is a read-only version.");
			}
			
			
			public  override void Sort (IComparer comparer)
			{
				throw new NotSupportedException("This is a read-only version.");
			}
			
			
			public  override void Sort (Int32 index, Int32 count, IComparer comparer)
			{
				throw new NotSupportedException("This is a read-only version.");
			}
			
			
			public override void TrimToSize ()
			{
				throw new NotSupportedException("This is a read-only version.");
			}
		}
		#endregion
	}
}
