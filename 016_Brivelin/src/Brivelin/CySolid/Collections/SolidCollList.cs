using System;
using System.Collections;
using Brivelin.CyMath;
using NineRays.Obfuscator;

namespace Brivelin.CySolid.Collections
{
	[Serializable]
	public class SolidCollList : ISolidList, IList, ICloneable
	{
		#region Static members

		/// <summary>
		/// Returns a view that throws on every change but still reflects changes made through the
		/// list passed in.
		/// </summary>
		public static SolidCollList ReadOnly(SolidCollList collection)
		{
			if (collection == null)
			{
				throw new ArgumentNullException("collection");
			}

			// The read-only view wraps the same Data instance instead of a copy, so later changes
			// made through the source list show through the view.
			return new ReadOnlySolidCollList(collection._data);
		}

		#endregion

		#region Private Data Class

		[Serializable]
		[NotObfuscate]
		private sealed class Data
		{
			//-------------------
			#region attributes

			/// <summary>
			/// Default initial capacity.
			/// </summary>
			[NotObfuscate]
			public const int DefaultCapacity = 16;
			/// <summary>
			/// Internal list that stores all elements.
			/// </summary>
			[NotObfuscate]
			public Solid[] Items;
			/// <summary>
			/// Number of elements in the list. Can be less then the number of actual items.
			/// </summary>
			[NotObfuscate]
			public int Count;
			/// <summary>
			/// Are the same items allowed in the list.
			/// </summary>
			[NotObfuscate]
			public bool IsUnique;

			#endregion

			//-------------------
			#region public methods

			/// <summary>
			/// Validate arguments.
			/// </summary>
			/// <param name="array">Array argument to check.</param>
			/// <param name="arrayIndex">Index argument to check.</param>
			public void CheckArguments(Array array, int arrayIndex)
			{
				if (array == null)
				{
					throw new ArgumentNullException("array");
				}
				if (array.Rank > 1)
				{
					throw new ArgumentException(@"Multidimensional arrays are not supported.", "array");
				}
				// An empty list copied to index 0 is accepted even for a zero-length array, which
				// the Length check below would refuse.
				if ((arrayIndex == 0)&&(Count == 0))
				{
					return;
				}
				if (arrayIndex < 0)
				{
					throw new ArgumentOutOfRangeException("arrayIndex", arrayIndex, @"Must not be negative.");
				}
				if (arrayIndex >= array.Length)
				{
					throw new ArgumentException(@"The specified value must be less than the length of the array.", "arrayIndex");
				}
				// Example: 5 items into an array of length 8 need arrayIndex <= 3.
				if (Count > (array.Length - arrayIndex))
				{
					throw new ArgumentException(@"Array is too small to store all items.", "array");
				}
			}

			/// <summary>
			/// Increase <see cref="Items"/> capacity to at least give value.
			/// </summary>
			/// <param name="min">Minimal capacity to set.</param>
			public void Grow(int min)
			{
				// Capacity doubles, or starts at DefaultCapacity from empty, unless the request is
				// larger. Examples: 16 -> 32 for one more item; 16 items plus an AddRange of 40
				// asks for 56, which beats 32, so 56 is used.
				int newcapacity = (Items.Length == 0) ? DefaultCapacity : Items.Length * 2;
				if (newcapacity < min)
				{
					newcapacity = min;
				}
				PrivateSetCapacity(newcapacity);
			}

			/// <summary>
			/// Set capacity of <see cref="Items"/> internal item list to value. Only leave enough space to store <see cref="Count"/> items.
			/// </summary>
			/// <param name="value">New capacity value.</param>
			public void PrivateSetCapacity(int value)
			{
				if (value == Items.Length)
				{
					return;
				}
				// Zero becomes a fresh array of DefaultCapacity, so Items is never left empty by
				// this path. TrimToSize on an empty list therefore leaves a capacity of 16.
				if (value == 0)
				{
					Items = new Solid[DefaultCapacity];
					return;
				}
				var items = new Solid[value];
				// Only the first Count slots are copied; callers must not pass a value below
				// Count, or Array.Copy throws.
				Array.Copy(Items, items, Count);
				Items = items;
			}
			#endregion
		}

		#endregion

		#region Private ReadOnlySolidCollList Subclass

		/// <summary>
		/// Read-only wrapper over a shared Data. Every member that would change count, order,
		/// items, capacity or IsUnique throws NotSupportedException; reads go to the base
		/// implementation.
		/// </summary>
		private sealed class ReadOnlySolidCollList : SolidCollList
		{
			//-------------------
			#region ctor

			public ReadOnlySolidCollList(Data list) : base(list)
			{
			}

			#endregion
			//---------
			#region private methods

	#pragma warning disable 1591
			public override int Capacity { get { return base.Capacity;} set {throw new NotSupportedException( "The collection is a read-only collection.");}} 
			public override bool IsFixedSize { get { return true;}}
			public override bool IsReadOnly { get { return true;}}
			
			public override bool IsUnique
			{
				get
				{
					return base.IsUnique;
				}
				set
				{
					throw new NotSupportedException( "The collection is a read-only collection.");
				}
			}
			public override Solid this[int index] { get { return base[index];} set {throw new NotSupportedException( "The collection is a read-only collection.");}}
			public override int Add(Solid value) {throw new NotSupportedException( "The collection is a read-only collection.");}
			public override void AddRange(SolidCollList collection) {throw new NotSupportedException( "The collection is a read-only collection.");}
			public override void AddRange(Solid[] array) {throw new NotSupportedException( "The collection is a read-only collection.");}
			public override void Clear() {throw new NotSupportedException( "The collection is a read-only collection.");}
			/// <summary>
			/// base.Clone makes an independent copy, and that copy's data is wrapped again, so
			/// cloning a read-only view gives a read-only list that no longer follows the source.
			/// </summary>
			public override object Clone(){return new ReadOnlySolidCollList(((SolidCollList) base.Clone())._data);}
			public override void Insert(int index, Solid value) {throw new NotSupportedException( "The collection is a read-only collection.");}
			public override void RemoveAt(int index) {throw new NotSupportedException( "The collection is a read-only collection.");}
			public override void RemoveRange(int index, int count) {throw new NotSupportedException( "The collection is a read-only collection.");}
			public override void Reverse() {throw new NotSupportedException( "The collection is a read-only collection.");}
			public override void Reverse(int index, int count) {throw new NotSupportedException( "The collection is a read-only collection.");}
			public override void Sort() {throw new NotSupportedException( "The collection is a read-only collection.");}
			public override void Sort(IComparer comparer) {throw new NotSupportedException( "The collection is a read-only collection.");}
			public override void Sort(int index, int count, IComparer comparer) {throw new NotSupportedException( "The collection is a read-only collection.");}
			public override void TrimToSize(){throw new NotSupportedException( "The collection is a read-only collection.");}
			#endregion
		}

		#endregion

		#region Private Enumerator Subclass

		[Serializable]
		private sealed class Enumerator : ISolidEnumerator, IEnumerator
		{
			#region fields
			//-------------------
			private readonly Data _list;
			/// <summary>
			/// The count taken at creation is the only thing that detects changes, so replacing an
			/// item in place or Sort and Reverse do not stop a running enumeration.
			/// </summary>
			private int _count;
			private int _index;
			#endregion
			//---------
			#region Constructor

			internal Enumerator(Data list)
			{
				_list = list;
				_count = list.Count;
				_index = -1;
			}
			#endregion
			//----------
			#region public

			#region public - method

			#region public - method - explicit interface implementation 

#pragma warning disable 1591
			object IEnumerator.Current { get { return Current;} }
#pragma warning restore 1591

			#endregion

			public bool MoveNext()
			{
				// Checked before advancing, so adding or removing items during a foreach throws at
				// the next step.
				if (_count != _list.Count)
				{
					throw new InvalidOperationException("Collection was modified.");
				}
				return (++_index < _count);
			}

			public void Reset()
			{
				// Takes the current count again, so an enumerator may be reused after the list has
				// changed.
				_count = _list.Count;
				_index = -1;
			}

			#endregion
			//............

			#region public - attribute


			public Solid Current
			{
				get
				{
					// Before the first MoveNext or after the last, _index falls outside 0..Count-1
					// and this throws with the same message as for a modification.
					if (_index < 0
						||
						_index >= _list.Count)
					{
						throw new InvalidOperationException("Collection was modified.");
					}
					return _list.Items[_index];
				}
			}

			#endregion

			//............

			#endregion
		}

		#endregion

		//-------------------
		#region private data

		[NotObfuscate]
		private readonly Data _data;

		#endregion
		//----------
		#region private - method

		private SolidCollList(Data list)
		{
			_data = list;
		}

		/// <summary>
		/// Check that in a <see cref="IsUnique"/> list the item is not used previous in the list. If it is, <see cref="NotSupportedException"/> is thrown.
		/// </summary>
		/// <param name="value">Item to be checked.</param>
		// ReSharper disable once UnusedParameter.Local
		private void CheckUnique(Solid value)
		{
			// Uniqueness is decided by IndexOf, so two distinct instances that compare equal
			// through Solid.Equals count as duplicates.
			if (IndexOf(value) >= 0)
				throw new NotSupportedException("Duplicate item not allowed in this collection");
		}
		/// <summary>
		/// Check that in a <see cref="IsUnique"/> list the item is not used previous in the list than at argument. 
		/// If it is, <see cref="NotSupportedException"/> is thrown.
		/// </summary>
		/// <param name="value">Item to be checked.</param>
		/// <param name="index">Index at what the item is allowed to be used, if <see cref="IsUnique"/>.</param>
		// ReSharper disable once UnusedParameter.Local
		private void CheckUnique(Solid value,int index)
		{
			int i = IndexOf(value);
			// The item may already sit at the slot being overwritten; only a match at any other
			// index is a duplicate.
			if (i >= 0 && i != index)
				throw new NotSupportedException("Duplicate item not allowed in this collection");
		}

		/// <summary>
		/// When <see cref="IsUnique"/> <see langword="set"/> is changed from <c>false</c> to <c>true</c>, this 
		/// method must be called first in order to convert the list to unique, or exception
		/// may later be thrown.
		/// </summary>
		private void MakeUnique()
		{
			var a = _data.Items;
			// Each item is compared with the first index at which an equal item occurs, so the
			// loop stops at 1: index 0 has nothing before it. The list is only checked and never
			// changed, and throwing leaves IsUnique unchanged.
			for (int i = _data.Count - 1; i > 0; --i)
			{
				var sp = a[i];
				if (IndexOf(sp) < i) //item found earlier in list
				{
					// ReSharper disable once NotResolvedInText
					throw new InvalidOperationException("List cannot be converted to unique because it has repeated items. Remove copies first");
				}
			}
		}

		private void GrowAndAdd(Solid[] array, int count)
		{
			if (count == 0)
			{
				return;
			}
			// Every new item is checked against the existing items before anything is copied, so a
			// duplicate leaves the list unchanged.
			if (_data.IsUnique)
			{
				for (int i = 0; i < count; ++i)
				{
					CheckUnique(array[i]);
					for (int j = 0; j < i; ++j)
					{
						if (array[i] == null ? array[j] == null : array[i].Equals(array[j]))
						{
							throw new NotSupportedException("Duplicate item not allowed in this collection");
						}
					}
				}
			}
			// Grows once for the whole batch instead of once per item.
			if (_data.Count + count > _data.Items.Length)
			{
				_data.Grow(_data.Count + count);
			}
			Array.Copy(array, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		}

		#endregion
		//----------
		#region public

		#region public - ctor

		/// <summary>
		/// Initialize the list with an initial capacity of <see cref="Data.DefaultCapacity"/>.
		/// </summary>
		public SolidCollList()
		{
			_data = new Data();
			_data.Items = new Solid[Data.DefaultCapacity];
		}
		/// <summary>
		/// Initialize the list with at least initial capacity elements.
		/// </summary>
		/// <param name="capacity">Minimal number of items which should fit in the list at start.</param>
		public SolidCollList(int capacity)
		{
			if (capacity < 0)
			{
				throw new ArgumentOutOfRangeException("capacity", capacity, "Must not be negative.");
			}
			_data = new Data();
			// A capacity of 0 is allowed; the first Add then grows to DefaultCapacity.
			_data.Items = new Solid[capacity];
		}
		/// <summary>
		/// Initialize the list with the items from <c>collection</c>.
		/// </summary>
		/// <param name="collection">The <see cref="SolidCollList"/> whose items to copy.</param>
		public SolidCollList(SolidCollList collection)
		{
			if (collection == null)
			{
				throw new ArgumentNullException("collection");
			}
			_data = new Data();
			// The array is sized exactly to the source count, so GrowAndAdd copies without
			// growing. IsUnique starts false, so no duplicate check runs and duplicates in the
			// source are kept.
			_data.Items = new Solid[collection.Count];
			GrowAndAdd(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Initialize the list with items from <c>array</c>.
		/// </summary>
		/// <param name="array">An array from where to copy the items.</param>
		public SolidCollList(Solid[] array)
		{
			if (array == null)
			{
				throw new ArgumentNullException("array");
			}
			_data = new Data();
			_data.Items = new Solid[array.Length];
			GrowAndAdd(array, array.Length);
		}
		#endregion
		//...........
		#region public - property

		#region public - property - interface implementation
		/// <summary>
		/// Number of elements in the underlying array containing list items. Can be more then <see cref="Count"/>.
		/// </summary>
		/// <exception cref="ArgumentOutOfRangeException">When set to a value less then <see cref="Count"/>.</exception>
		public virtual int Capacity
		{
			get
			{
				return _data.Items.Length;
			}
			set
			{
				// Shrinking below Count would drop items, so it is refused; setting it to Count is
				// the same as TrimToSize.
				if (value < _data.Count)
				{
					throw new ArgumentOutOfRangeException("value", value, "Must not be less then Count.");
				}
				_data.PrivateSetCapacity(value);
			}
		}

		/// <summary>
		/// Number of items in the list. Can be smaller then <see cref="Capacity"/>.
		/// </summary>
		public int Count { get { return _data.Count; } }

		/// <summary>
		/// <see langword="Const"/>ant <see langword="false"/>. List can add, remove and change items.
		/// </summary>
		public virtual bool IsFixedSize { get { return false; } }

		/// <summary>
		/// <see langword="Const"/>ant <see langword="false"/>. List is not protected from changes.
		/// </summary>
		public virtual bool IsReadOnly { get { return false; } }

		/// <summary>
		/// <see langword="Const"/>ant <see langword="false" />. List is not synchronized.
		/// </summary>
		public bool IsSynchronized { get { return false; } }


		/// <summary>
		/// Specify if the <i>same item</i> should not be allowed to be added (inserted) twice in the list. Default is <see langword="false"/>,
		/// it should be set to <see langword="true"/> only for special cases.
		/// </summary>
		/// <exception cref="InvalidOperationException">Set to <see langword="true"/>, when some items are already used twice in the list.</exception>
		public virtual bool IsUnique
		{
			get
			{
				return _data.IsUnique;
			}
			set
			{
				if (value == _data.IsUnique)
				{
					return;
				}
				// Turning uniqueness on scans for existing duplicates first and throws if any are
				// found. Turning it off needs no check.
				if (value)
				{
					MakeUnique();
				}
				_data.IsUnique = value;
			}
		}

		/// <summary>
		/// Get/set the item at specified index.
		/// </summary>
		/// <param name="index">Index of the item to be returned / replaced.</param>
		/// <exception cref="NotSupportedException">For set when <see cref="IsUnique"/> is <see langword="true"/> and the 
		/// trying to set the item is already in the list at other index.</exception>
		public virtual Solid this[int index]
		{
			get
			{
				if (index < 0)
				{
					throw new ArgumentOutOfRangeException("index", index, "Must not be negative.");
				}
				if (index >= _data.Count)
				{
					throw new ArgumentOutOfRangeException("index", index, "Must be smaller then Count");
				}
				return _data.Items[index];
			}
			set
			{
				if (index < 0)
				{
					throw new ArgumentOutOfRangeException("index", index, "Must not be negative.");
				}
				if (index >= _data.Count)
				{
					throw new ArgumentOutOfRangeException("index", index, "Must be smaller then Count");
				}
				if (_data.IsUnique)
				{
					CheckUnique(value,index);
				}
				_data.Items[index] = value;
			}
		}

		#region public - property - private interface implementation

#pragma warning disable 1591
		/// <summary>
		/// A value that is not a Solid fails the cast with InvalidCastException; null passes
		/// through.
		/// </summary>
		object IList.this[int index] { get { return this[index];} set { this[index] = (Solid) value;}}
		/// <summary>
		/// The lock object is the shared Data, so a list and its read-only views lock on the same
		/// object.
		/// </summary>
		public object SyncRoot { get { return _data; } }

#pragma warning restore 1591

		#endregion

		#endregion

		#endregion
		//...........
		#region public - method

		#region public - method - interface implementation

		/// <summary>
		/// Add an item to the end of the list.
		/// </summary>
		/// <param name="value">The item to add.</param>
		/// <returns>Index where the item was inserted.</returns>
		/// <exception cref="NotSupportedException">When this item is already in the list 
		/// and <see cref="IsUnique"/> is set to <see langword="true"/>. </exception>
		public virtual int Add(Solid value)
		{
			if (_data.IsUnique)
			{
				CheckUnique(value);
			}

			var n = _data.Count;
			if (n == _data.Items.Length)
			{
				_data.Grow(n + 1);
			}
			_data.Items[n] = value;
			// The post-increment returns the old count, which is the index the item was just
			// stored at.
			return _data.Count++;
		}
		int IList.Add(object value)
		{
			return Add((Solid) value);
		}
		/// <summary>
		/// Add all items of <c>collection</c> to the end of this list, in the same order.
		/// </summary>
		/// <param name="collection">Items to add.</param>
		/// <exception cref="NotSupportedException">When <see cref="IsUnique"/> is set to <see langword="true"/>,
		/// and some of the items is already in the list.</exception>
		public virtual void AddRange(SolidCollList collection)
		{
			if (collection == null)
			{
				throw new ArgumentNullException("collection");
			}
			GrowAndAdd(collection._data.Items, collection.Count);
		}
		/// <summary>
		/// Add all items of <c>array</c> to the end of this list, in the same order.
		/// </summary>
		/// <param name="array">Items to add.</param>
		/// <exception cref="NotSupportedException">When <see cref="IsUnique"/> is set to <see langword="true"/>,
		/// and some of the items is already in the list.</exception>
		public virtual void AddRange(Solid[] array)
		{
			if (array == null)
			{
				throw new ArgumentNullException("array");
			}
			GrowAndAdd(array, array.Length);
		}

		public int BinarySearch(Solid value, IComparer comparer)
		{
			// The range must already be sorted with the same comparer. As with Array.BinarySearch,
			// a miss returns the bitwise complement of the insertion point.
			return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
		}
		public int BinarySearch(int index, int count, Solid value, IComparer comparer)
		{
			if (index < 0)
			{
				throw new ArgumentOutOfRangeException("index", index, "Must not be negative.");
			}
			if (count < 0)
			{
				throw new ArgumentOutOfRangeException("count", count, "Must not be negative.");
			}
			// Example: Count 10, index 7, count 4 gives 11 > 10 and is rejected; index 7, count 3
			// is accepted.
			if ((index + count) > _data.Count)
			{
				throw new ArgumentException("index + count > Count.");
			}
			return Array.BinarySearch(_data.Items, index, count, value, comparer);
		}

		/// <summary>
		/// Remove all items from the list. Capacity is not changed. 
		/// </summary>
		public virtual void Clear()
		{
			if (_data.Count == 0)
			{
				return;
			}
			// Stale references past Count are cleared so removed solids are no longer held by the
			// array; capacity stays the same.
			Array.Clear(_data.Items, 0, _data.Count);
			_data.Count = 0;
		}

		/// <summary>
		/// Clone this list. This implementation called by the derived classes.
		/// </summary>
		/// <returns>New list, containing the same items as this one.</returns>
		public virtual object Clone()
		{
			var ret = new SolidCollList(_data.Count);
			// Shallow: the clone holds the same Solid instances. It is sized to Count rather than
			// to this capacity, and keeps the IsUnique setting.
			Array.Copy(_data.Items, 0, ret._data.Items, 0, _data.Count);
			ret._data.Count = _data.Count;
			ret._data.IsUnique = _data.IsUnique;
			return ret;
		}

		/// <summary>
		/// Does this list contains the item <c>value</c>.
		/// </summary>
		/// <param name="value">Item to check have in this list.</param>
		/// <returns><see langword="True"/> if the item is in this list, <see langword="false"/> otherwise.</returns>
		/// <remarks>
		/// If <c>value</c> is <c>null</c>, this function tests if a <c>null</c> item is in this list.
		/// </remarks>
		public bool Contains(Solid value)
		{
			return (IndexOf(value) >= 0);
		}
		bool IList.Contains(Object value)
		{
			return Contains((Solid) value);
		}
		/// <summary>
		/// Creates a copy of this collection, with all items stored in the new copy being cloned(no longer the same instances).
		/// </summary>
		/// <returns>Copy with all items in this list cloned.</returns>
		public SolidCollList Copy()
		{
			int n = _data.Count;
			var ret = new SolidCollList(n);
			var thisitem = _data.Items;
			var retitem = ret._data.Items;
			for (int i = 0; i < n; ++i)
			{
				// Null slots stay null instead of being cloned. The copy starts with IsUnique
				// false.
				if (thisitem[i] != null)
				{
					retitem[i] = (Solid) thisitem[i].Clone();
				}
			}
			ret._data.Count = n;
			return ret;
		}

		/// <summary>
		/// Copy all items from this list in <c>array</c> beginning from index 0.
		/// </summary>
		/// <param name="array">Array in which to copy the items.</param>
		public void CopyTo(Solid[] array)
		{
			((ICollection)this).CopyTo(array, 0);
		}
		/// <summary>
		/// Copy all items from this list in <c>array</c> beginning from index <c>arrayStart</c> in the array.
		/// </summary>
		/// <param name="array">Array in which to copy the items.</param>
		/// <param name="arrayIndex">The index in array from where to start the write.</param>
		public void CopyTo(Solid[] array, int arrayIndex)
		{
			((ICollection)this).CopyTo(array, arrayIndex);
		}
		void ICollection.CopyTo(Array array, int arrayIndex)
		{
			_data.CheckArguments(array, arrayIndex);
			Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
		}

		/// <summary>
		/// Get a non clonnable enumerator, which use <see langword="this" /> list <see langword="to" /> enumerate the items.
		/// </summary>
		/// <returns><see cref="ISolidEnumerator"/> for this <see cref="SolidCollList"/> instance.</returns>
		public ISolidEnumerator GetEnumerator()
		{
			return new Enumerator(_data);
		}
		/// <summary>
		/// Explicit interface implementation for <see cref="IEnumerable.GetEnumerator"/>.
		/// </summary>
		/// <returns>The enumerator of the <see langword="public"/> <c>GetEnumerator</c> method.</returns>
		System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
		{
			// The cast holds because Enumerator implements both interfaces.
			return (System.Collections.IEnumerator) GetEnumerator();
		}

		/// <summary>
		/// Get the 0 based index of the <c>value</c> parameter in this list.
		/// </summary>
		/// <param name="value">The lookup item.</param>
		/// <returns>Index of the item in this list when found, <c>-1</c> otherwise.</returns>
		public int IndexOf(Solid value)
		{
			int count = _data.Count;
			var items = _data.Items;
			// Null is matched by reference, since calling Equals on null would throw. A non-null
			// value uses its own Equals, so the first equal item is returned, not necessarily the
			// same instance.
			if (value == null)
			{
				for (int i = 0; i < count; ++i)
				{
					if (items[i] == null)
					{
						return i;
					}
				}
				return -1;
			}
			for (int i = 0; i < count; ++i)
			{
				if (value.Equals( items[i]))
				{
					return i;
				}
			}
			return -1;
		}
		int IList.IndexOf(Object value)
		{
			return IndexOf((Solid) value);
		}

		/// <summary>
		/// Insert the item <c>value</c> at index <c>index</c> of this list.
		/// </summary>
		/// <param name="index">Index where to insert the items.</param>
		/// <param name="value">Item to insert.</param>
		/// <exception cref="NotSupportedException">When <see cref="IsUnique"/> and the item is already in the list.</exception>
		public virtual void Insert(int index, Solid value)
		{
			var n = _data.Count;
			if (index < 0)
			{
				throw new ArgumentOutOfRangeException("index", index, "Must not be negative.");
			}
			if (index > n)
			{
				throw new ArgumentOutOfRangeException("index", index, "Must be smaller or equal to Count.");
			}

			// The uniqueness check runs before any shifting, so a rejected insert leaves the list
			// untouched. Inserting at index == Count appends.
			if (_data.IsUnique)
			{
				CheckUnique(value);
			}

			if (n == _data.Items.Length)
			{
				_data.Grow(n + 1);
			}
			if (index < n)
			{
				// Shifts items index..n-1 one place right. Array.Copy handles the overlap within
				// one array correctly. Example: n 4, index 1 moves 3 items.
				Array.Copy(_data.Items, index, _data.Items, index + 1,n - index);
			}
			_data.Items[index] = value;
			_data.Count++;
		}
		void IList.Insert(int index, object value)
		{
			Insert(index, (Solid) value);
		}
		/// <summary>
		/// Remove <c>value</c> item from this list.
		/// </summary>
		/// <param name="value">The item to remove.</param>
		public void Remove(Solid value)
		{
			int index = IndexOf(value);
			if (index >= 0)
			{
				RemoveAt(index);
			}
		}
		void IList.Remove(Object value)
		{
			Remove((Solid) value);
		}

		/// <summary>
		/// Remove item at <c>index</c> index from this list.
		/// </summary>
		/// <param name="index">Index of the item to remove.</param>
		/// <exception cref="ArgumentOutOfRangeException">When index is negative or not smaller then <see cref="Count"/>.</exception>
		public virtual void RemoveAt(int index)
		{
			if (index < 0)
			{
				throw new ArgumentOutOfRangeException("index", index, "Must not be negative.");
			}
			if (index >= _data.Count)
			{
				throw new ArgumentOutOfRangeException("index", index, "Must be smaller then Count");
			}

			// Count is decreased first, so realcount is the index of the old last item. That slot
			// is nulled after the shift so the array holds no duplicate reference.
			var realcount = --_data.Count;
			var items = _data.Items;
			if (index < realcount)
			{
				Array.Copy(items, index + 1, items, index, realcount - index);
			}
			items[realcount] = null;
		}

		/// <summary>
		/// Remove <c>count</c> items from this list starting from the item with index <c>index</c>.
		/// </summary>
		/// <param name="index">Index of the first item to remove.</param>
		/// <param name="count">Number of items to remove.</param>
		/// <exception cref="ArgumentOutOfRangeException">When index is negative or count negative
		/// or, <c>index + count >= Count</c>.</exception>
		public virtual void RemoveRange(int index, int count)
		{
			if (index < 0)
			{
				throw new ArgumentOutOfRangeException("index", index, "Must not be negative.");
			}
			if (count < 0)
			{
				throw new ArgumentOutOfRangeException("count", count, "Must not be negative.");
			}
			if ((index + count) > _data.Count)
			{
				throw new ArgumentException("index + count > Count.");
			}
			if (count == 0)
			{
				return;
			}

			// Example: Count 10, RemoveRange(2, 3) sets Count to 7, moves items 5..9 down to 2..6,
			// then clears slots 7..9.
			_data.Count -= count;
			if (index < _data.Count)
			{
				Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			}
			// Clears the vacated tail so the removed solids are no longer referenced.
			Array.Clear(_data.Items, _data.Count, count);
		}

		/// <summary>
		/// Reverse the order of the items in this list.
		/// </summary>
		public virtual void Reverse()
		{
			if (_data.Count > 1)
			{
				Array.Reverse(_data.Items, 0, _data.Count);
			}
		}

		/// <summary>
		/// Revere the items in the <c>count</c> range in this list starting from item with index <c>index</c>.
		/// </summary>
		/// <param name="index">Index of the first item from where to reverse the list.</param>
		/// <param name="count">Number of elements to rearrange.</param>
		/// <exception cref="ArgumentException">When <c>index + count > Count</c>.</exception>
		/// <exception cref="ArgumentOutOfRangeException">When index or count are negative.</exception>
		public virtual void Reverse(int index, int count)
		{
			if (index < 0)
			{
				throw new ArgumentOutOfRangeException("index", index, "Must not be negative.");
			}
			if (count < 0)
			{
				throw new ArgumentOutOfRangeException("count", count, "Must not be negative.");
			}
			if ((index + count) > _data.Count)
			{
				throw new ArgumentException("index + count > Count.");
			}

			// Reversing or sorting fewer than two items changes nothing, so Array is not called.
			if ((count > 1) && (_data.Count > 1))
			{
				Array.Reverse(_data.Items, index, count);
			}
		}

		/// <summary>
		/// Sort this list using the <see cref="IComparable{T}.CompareTo"/> method with parameter the item to compare to.
		/// </summary>
		public virtual void Sort()
		{
			// Uses each item's IComparable; items that do not implement it, or null mixed with
			// non-null in some comparers, make Array.Sort throw.
			if (_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count);
		}

		/// <summary>
		/// Sort this list using the <see cref="IComparer"/> interface method <see cref="IComparer.Compare"/>.
		/// </summary>
		/// <param name="comparer">An interface which do the actual comparison of two items.</param>
		/// <exception cref="InvalidOperationException">When the comparer encounter the 
		/// situation (one item null, other not null) which is not defined in its method.</exception>
		/// <exception cref="ArgumentException">When the items don't implement the <see cref="IComparable"/> interface 
		/// or meet the comparer failed situation.</exception>
		/// <remarks>If the comparer is <see langword="null"/>, the default comparer is used. 
		/// In this case the comparison values are computed by each item <see cref="IComparable.CompareTo"/> method.</remarks>
		public virtual void Sort(IComparer comparer)
		{
			if (_data.Count > 1)
				Array.Sort(_data.Items, 0, _data.Count, comparer);
		}

		/// <summary>
		/// Sort <c>count</c> items starting from item with index <c>index</c> <see langword="in"/> this list using either
		/// the <see cref="IComparable"/> interface method <see cref="IComparable.CompareTo"/> (if <c>comparer</c> is <see langword="null"/>\), or 
		/// <see cref="IComparer"/> interface method <see cref="IComparer.Compare"/>.
		/// </summary>
		/// <param name="index">Index from which to start the sorting.</param>
		/// <param name="count">Number of items to sort.</param>
		/// <param name="comparer">An interface which do the actual comparison of two items.</param>
		/// <remarks>If the comparer is <see langword="null"/>, the default comparer is used. 
		/// In this case the comparison values are computed by each item <see cref="IComparable.CompareTo"/> method.</remarks>
		/// <exception cref="InvalidOperationException">When the comparer encounter the 
		/// situation (one item null, other not null) which is not defined in its method.</exception>
		/// <exception cref="ArgumentException">When the items don't implement the <see cref="IComparable"/> interface 
		/// or meet the comparer failed situation.</exception>
		/// <exception cref="ArgumentOutOfRangeException">When <c>index</c> <see langword="or"/> <c>count</c> is negative.</exception>
		/// <exception cref="ArgumentException">When <c>index + count > Count</c>.</exception>
		public virtual void Sort(int index, int count, IComparer comparer)
		{
			if (index < 0)
			{
				throw new ArgumentOutOfRangeException("index", index, "Must not be negative.");
			}
			if (count < 0)
			{
				throw new ArgumentOutOfRangeException("count", count, "Must not be negative.");
			}
			if ((index + count) > _data.Count)
			{
				throw new ArgumentException("index + count > Count.");
			}
			if ((count > 1) && (_data.Count > 1))
			{
				Array.Sort(_data.Items, index, count, comparer);
			}
		}

		/// <summary>
		/// Create a new array and copy all the items from this list there.
		/// </summary>
		/// <returns>The newly allocated array with <c>Count</c> size and containing all items from this list.</returns>
		public Solid[] ToArray()
		{
			var ret = new Solid[_data.Count];
			Array.Copy(_data.Items, ret, _data.Count);
			return ret;
		}

		/// <summary>
		/// Sets the capacity to be equal to the number of actual stored items. 
		/// </summary>
		public virtual void TrimToSize()
		{
			// Releases unused slots. When Count is 0 this leaves DefaultCapacity, not an empty
			// array.
			_data.PrivateSetCapacity(_data.Count);
		}
		/// <summary>
		/// Remove the items from the list and dispose them.
		/// </summary>
		public virtual void ClearAndDispose()
		{
			// Items are disposed while enumerating, so Dispose must not add to or remove from this
			// list, or the next MoveNext throws. Clear runs only after every item has been
			// disposed.
			foreach (var item in this)
			{
				if (item != null)
				{
					item.Dispose();
				}
			}
			// If a Dispose throws, Clear is never reached and every item stays in the list,
			// including the ones already disposed.
			Clear();
		}

		#endregion
		//..............
		#region "ISolidList" method

		/// <summary>
		/// Translate all the items in the list.
		/// </summary>
		/// <param name="translationVector">Vector representing the direction of translation.</param>
		public void Translate(Brivelin.CyMath.Vector3 translationVector)
		{
			foreach (var item in this)
			{
				// Null slots are skipped. Each solid is changed in place, so solids shared with
				// other lists or with a shallow Clone move there too.
				if (item != null) item.Translate(translationVector);
			}

		}

		/// <summary>
		/// Rotate all the items in the list.
		/// </summary>
		/// <param name="center">Center of the rotation, a 3D point relative to which to rotate.</param>
		/// <param name="axis">Axis of the rotation, a 3D vector indtroducing an axis passing through 
		/// the <paramref name="center"/> and having the specified orientation.</param>
		/// <param name="angle">What angle to rotate about <paramref name="axis"/>.</param>
		/// <remarks>
		/// The <paramref name="axis"/> can be non normalized, but then it is converted to a normalized vector before rotation.</remarks>
		public void Rotate(Brivelin.CyMath.Vector3 center, Brivelin.CyMath.Vector3 axis, double angle)
		{
			foreach (var item in this)
			{
				// Every item gets the same center, axis and angle. Null slots are skipped, and a
				// solid held twice is rotated twice.
				if (item != null) item.Rotate(center, axis, angle);
			}

		}

		#endregion

		#endregion
		//...........
		#endregion
	}
}
