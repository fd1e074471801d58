using System;
using System.Collections;
using Brivelin.PrilaZo;
using ObfuscatorAttribute = NineRays.Obfuscator.NotObfuscateAttribute;

namespace Brivelin.CyMath.Collections {
	/// <summary>
	/// Represents collection of objects of 
	/// type <see cref="Brivelin.CyMath.Geo2D.BBox2"/>.
	/// </summary>
	/// <remarks>Collections are zero-indexed.</remarks>
	[Serializable]
	public class BBox2List: IBBox2List, IBBox2Collection, IList, ICollection, IEnumerable, ICloneable
	{
		#region Private types

		// In-memory data representation
		[Serializable]
		[ObfuscatorAttribute]
		private sealed class Data {
			/// <summary>
			/// Used both as the first size and as the fallback when the capacity is set to zero.
			/// </summary>
			[ObfuscatorAttribute]
			public const int DefaultCapacity = 16;

			/// <summary>
			/// Only the first Count slots hold items, and every slot past Count is kept null by
			/// Clear, RemoveAt and RemoveRange.
			/// </summary>
			[ObfuscatorAttribute]
			public Brivelin.CyMath.Geo2D.BBox2[] Items;
			[ObfuscatorAttribute]
			public int Count;
			/// <summary>
			/// When this is true, no reference may appear twice among the first Count items. A null
			/// counts as a value, so it too may appear only once.
			/// </summary>
			[ObfuscatorAttribute]
			public bool IsUnique;

			public Data() {}

			/// <summary>
			/// Validates an ICollection.CopyTo call before Array.Copy runs.
			/// </summary>
			public void CheckCopyTo(Array array, int arrayIndex) {
				if (array == null)
					throw new BaseArgumentNullException("array"); //$NON-NLS-1$
				if (array.Rank > 1)
					throw new BaseArgumentException(
						"Arg_RankMultiDimNotSupported", //$NON-NLS-1$
						"array"); //$NON-NLS-1$
				// An empty list copied at index 0 is allowed even into a zero-length array, where
				// the next check would otherwise fail.
				if (arrayIndex == 0 && this.Count == 0)
					return; // Nothing to copy
				if (arrayIndex < 0)
					throw new BaseArgumentOutOfRangeException(
						"arrayIndex", arrayIndex, "ArgumentOutOfRange_NeedNonNegNum");  //$NON-NLS-1$ //$NON-NLS-2$
				// This check comes after the empty-list case on purpose, because for a zero-length
				// array arrayIndex 0 would already be out of range.
				if (arrayIndex >= array.Length)
					throw new BaseArgumentException(
						"Arg_IndexMustBeLessOrEqual",  //$NON-NLS-1$
						"arrayIndex"); //$NON-NLS-1$
				if (this.Count > array.Length - arrayIndex)
					throw new BaseArgumentException(
						"Argument_InvalidArrayLength",  //$NON-NLS-1$
						"array"); //$NON-NLS-1$
			}

			/// <summary>
			/// Growth doubles the current size, starting from DefaultCapacity when the array is
			/// empty, and goes straight to min when doubling is not enough. For example, 16 items
			/// plus 40 more gives max(32, 56) = 56.
			/// </summary>
			public void EnsureCapacity(int min) {
				int newCapacity = 
					this.Items.Length == 0 ? Data.DefaultCapacity : 
					this.Items.Length * 2;
				if (newCapacity < min)
					newCapacity = min;

				this.Capacity(newCapacity);
			}

			public void Capacity(int value) {
				if (value == this.Items.Length)
					return;

				// A requested capacity of zero gives a default-sized array, so TrimToSize on an
				// empty list leaves 16 slots and not 0.
				if (value == 0) {
					this.Items = new Brivelin.CyMath.Geo2D.BBox2[Data.DefaultCapacity];
					return;
				}

				Brivelin.CyMath.Geo2D.BBox2[] newItems = 
					new Brivelin.CyMath.Geo2D.BBox2[value];
				// Only the first Count items move across, since the slots beyond Count are empty
				// anyway.
				Array.Copy(this.Items, newItems, this.Count);
				this.Items = newItems;
			}
		}

		/// <summary>
		/// Runs over the shared Data. It detects changes only through Count, so replacing an item
		/// with the indexer, sorting or reversing during enumeration goes unnoticed.
		/// </summary>
		[Serializable]
		private sealed class Enumerator: IBBox2Enumerator, IEnumerator {
			internal Enumerator(Data data) {
				this._data = data;
				// This snapshot of the count is what MoveNext compares against to spot additions
				// and removals.
				this._count = data.Count; 
				this._index = -1;
			}

			#region Impement IBBox2Enumerator interface
			public Brivelin.CyMath.Geo2D.BBox2 Current { 
				get {
					// Rejects reads both before the first MoveNext and after the last one.
					if (this._index < 0 || this._index >= this._data.Count)
						throw new InvalidOperationException(
							"InvalidOperation_EnumNotStarted");  //$NON-NLS-1$
					return this._data.Items[this._index];
				}
			}

			object IEnumerator.Current {
				get {
					return this.Current;
				}
			}

			public bool MoveNext() {
				// Throws if the count changed since the enumerator was created or reset. A removal
				// followed by an add leaves the count unchanged and is not detected.
				if (this._count != this._data.Count)
					throw new InvalidOperationException(
						"InvalidOperation_EnumFailedVersion");  //$NON-NLS-1$

				return ++this._index < this._count;
			}

			public void Reset() {
				this._count = this._data.Count; 
				this._index = -1;
			}
			#endregion // Impement IBBox2Enumerator interface

			private readonly Data _data;
			private int _count;
			private int _index;
		}

		#region ReadOnlyBBox2List
		/// <summary>
		/// Wraps the very same Data as the source list, so later changes made through the source
		/// show through this view, while every mutating member here throws.
		/// </summary>
		private sealed class ReadOnlyBBox2List: BBox2List {
			public ReadOnlyBBox2List(Data data) : base(data) {}

			public override int Capacity {
				get {
					return base.Capacity;
				}
				set {
					throw new BaseNotSupportedException(
						"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
				}
			}

			public override bool IsFixedSize {
				get {
					return true;
				}
			}

			public override bool IsReadOnly {
				get {
					return true;
				}
			}

			public override bool IsUnique {
				get {
					return base.IsUnique;
				}
				// Blocks changes to the uniqueness flag through the view, because the flag lives
				// in the shared Data and would change the source list too.
				set {
					throw new BaseNotSupportedException(
						"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
				}
			}

			public override Brivelin.CyMath.Geo2D.BBox2 this[int index] {
				get {
					return base[index];
				}
				set {
					throw new BaseNotSupportedException(
						"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
				}
			}

			public override int Add(Brivelin.CyMath.Geo2D.BBox2 value) {
				throw new BaseNotSupportedException(
					"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
			}

			public override void AddRange(BBox2List collection) {
				throw new BaseNotSupportedException(
					"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
			}

			public override void AddRange(Brivelin.CyMath.Geo2D.BBox2[] array) {
				throw new BaseNotSupportedException(
					"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
			}

			public override void Clear() {
				throw new BaseNotSupportedException(
					"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
			}

			public override object Clone() {
				// The base clone copies the items into new storage, and the result is wrapped
				// again so the clone stays read-only.
				return new ReadOnlyBBox2List(((BBox2List)base.Clone())._data);
			}

			public override void Insert(int index, Brivelin.CyMath.Geo2D.BBox2 value) {
				throw new BaseNotSupportedException(
					"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
			}

			public override void RemoveAt(int index) {
				throw new BaseNotSupportedException(
					"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
			}

			public override void RemoveRange(int index, int count) {
				throw new BaseNotSupportedException(
					"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
			}

			public override void Reverse() {
				throw new BaseNotSupportedException(
					"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
			}

			public override void Reverse(int index, int count) {
				throw new BaseNotSupportedException(
					"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
			}

			public override void Sort() {
				throw new BaseNotSupportedException(
					"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
			}

			public override void Sort(System.Collections.IComparer comparer) {
				throw new BaseNotSupportedException(
					"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
			}

			public override void Sort(int index, int count, System.Collections.IComparer comparer) {
				throw new BaseNotSupportedException(
					"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
			}

			public override void TrimToSize() {
				throw new BaseNotSupportedException(
					"NotSupported_ReadOnlyCollection"); //$NON-NLS-1$
			}
		}
		#endregion //ReadOnlyBBox2List
		#endregion

		#region Construct

		/// <summary>
		/// Only used for the read-only wrapper, which must share the caller's Data instead of
		/// copying it.
		/// </summary>
		private BBox2List(Data data) {
			this._data = data;
		}

		/// <summary>
		/// Initializes a new empty instance of <see cref="BBox2List"/> class 
		/// which will be the start of construction of 
		/// an instance of <see cref="BBox2List"/> class.
		/// </summary>
		public BBox2List() { 
			this._data = new Data();
			this._data.Items = new Brivelin.CyMath.Geo2D.BBox2[Data.DefaultCapacity];
		}
		
		/// <summary>
		/// Initializes a new empty instance of <see cref="BBox2List"/> class 
		/// which will be the start of construction of 
		/// an instance of <see cref="BBox2List"/> class
		/// that will be able to contains specified 
		/// number of items <paramref name="capacity"/>.
		/// </summary>
		/// <param name="capacity">Specified capacity.</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// Parameter <paramref name="capacity"/> 
		/// can not be less than <c>0</c>.
		/// </exception>
		public BBox2List(int capacity) { 
			if (capacity < 0)
				throw new BaseArgumentOutOfRangeException(
					"capacity", capacity, "ArgumentOutOfRange_NeedNonNegNum"); //$NON-NLS-1$ //$NON-NLS-2$

			this._data = new Data();
			// A capacity of zero gives a zero-length array, and the first Add then grows it to
			// DefaultCapacity.
			this._data.Items = new Brivelin.CyMath.Geo2D.BBox2[capacity];
		}

		/// <summary>
		/// Initializes a new instance of <see cref="BBox2List"/> class
		/// that contains elements copied from the specified <see cref="BBox2List"/>.
		/// </summary>
		/// <param name="collection">The <see cref="BBox2List"/> whose 
		/// elements are copied to the new <see cref="BBox2List"/>.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Parameter <paramref name="collection"/> can not be <see langword="null"/>.
		/// </exception>
		public BBox2List(BBox2List collection) { 
			if (collection == null)
				throw new BaseArgumentNullException("collection"); //$NON-NLS-1$

			this._data = new Data();
			// The array is sized to the exact source count, so the copy starts full and the next
			// Add doubles it.
			this._data.Items = new Brivelin.CyMath.Geo2D.BBox2[collection.Count];
			// IsUnique is still false on a new Data, so duplicates from the source are copied
			// without any check.
			this.InternalAddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Initializes a new instance of <see cref="BBox2List"/> class
		/// that contains elements copied from the specified array.
		/// </summary>
		/// <param name="array">The <see cref="Brivelin.CyMath.Geo2D.BBox2"/> array
		/// whose elements are copied to the new <see cref="BBox2List"/>.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Parameter <paramref name="array"/> can not be <see langword="null"/>.
		/// </exception>
		public BBox2List(Brivelin.CyMath.Geo2D.BBox2[] array) { 
			if (array == null)
				throw new BaseArgumentNullException("array"); //$NON-NLS-1$

			this._data = new Data();
			this._data.Items = new Brivelin.CyMath.Geo2D.BBox2[array.Length];
			this.InternalAddRange(array, array.Length);
		}

		#endregion // Construct

		#region IList interface implementation
		#region ICollection interface implementation
		/// <summary>
		/// Gets and sets the number of items this 
		/// <see cref="BBox2List"/> can contain.
		/// </summary>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// Value can not be less <see cref="BBox2List.Count"/> property.
		/// </exception>
		public virtual int Capacity {
			get {
				return this._data.Items.Length;
			}
			set {
				// Shrinking below Count would drop items, so that is rejected before the array is
				// reallocated.
				if (value < this._data.Count)
					throw new BaseArgumentOutOfRangeException(
						"value", value, "ArgumentOutOfRange_SmallCapacity"); //$NON-NLS-1$ //$NON-NLS-2$
				this._data.Capacity(value);
			}
		}

		/// <summary>
		/// Gets a value indicating whether a <see cref="BBox2List"/>
		/// has a fixed size.
		/// </summary>
		public virtual bool IsFixedSize {
			get {
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether a <see cref="BBox2List"/>
		/// is read-only.
		/// </summary>
		public virtual bool IsReadOnly {
			get {
				return false;
			}
		}

		/// <summary>
		/// Gets a value indicating whether access to a 
		/// <see cref="BBox2List"/> is synchronized (thread safe).
		/// </summary>
		public bool IsSynchronized {
			get {
				return false;
			}
		}

		/// <summary>
		/// Gets and sets whether the items of 
		/// a <see cref="BBox2List"/> must be unique.
		/// </summary>
		public virtual bool IsUnique {
			get {
				return this._data.IsUnique;
			}
			set {
				// Setting the current value again is a no-op, so the full duplicate scan runs only
				// when uniqueness is switched on.
				if (value == this._data.IsUnique)
					return;
				// Existing items are checked first, so the flag is never set on a list that
				// already holds duplicates.
				if (value)
					this.CheckReferences();
				this._data.IsUnique = value;
			}
		}

		/// <summary>
		/// Gets the number of items contained in 
		/// a <see cref="BBox2List"/>.
		/// </summary>
		public int Count {
			get {
				return this._data.Count;
			}
		}

		/// <summary>
		/// Gets and sets an items of <see cref="BBox2List"/> by index.
		/// </summary>
		/// <param name="index">Index of item.</param>
		public virtual Brivelin.CyMath.Geo2D.BBox2 this[int index]
		{
			get { 
				if (index < 0)
					throw new BaseArgumentOutOfRangeException(
						"index", index, "ArgumentOutOfRange_NeedNonNegNum"); //$NON-NLS-1$ //$NON-NLS-2$
				if (index >= this._data.Count)
					throw new BaseArgumentOutOfRangeException(
						"index", index, "ArgumentOutOfRange_Index"); //$NON-NLS-1$ //$NON-NLS-2$
				return this._data.Items[index];
			}
			set {
				if (index < 0)
					throw new BaseArgumentOutOfRangeException(
						"index", index, "ArgumentOutOfRange_NeedNonNegNum"); //$NON-NLS-1$ //$NON-NLS-2$
				if (index >= this._data.Count)
					throw new BaseArgumentOutOfRangeException(
						"index", index, "ArgumentOutOfRange_Index"); //$NON-NLS-1$ //$NON-NLS-2$
				if (this._data.IsUnique)
					this.CheckValueUnique(value, index);
				this._data.Items[index] = value;
			}
		}

		object IList.this[int index]
		{
			get { 
				return this[index];
			}
			set {
				this[index] = (Brivelin.CyMath.Geo2D.BBox2)value;
			}
		}

		/// <summary>
		/// Gets an object that can be used to synchronize 
		/// access to a <see cref="BBox2List"/>.
		/// </summary>
		public object SyncRoot {
			get {
				// Returns the shared Data, so a list and its read-only wrappers all lock on the
				// same object.
				return this._data;
			}
		}
		#endregion // ICollection interface implementation
				
		#region public methods
		/// <summary>
		/// Adds an item to the end of a <see cref="BBox2List"/>.
		/// </summary>
		/// <param name="value"><see cref="Brivelin.CyMath.Geo2D.BBox2"/> to be added
		/// to the end of the <see cref="BBox2List"/>.</param>
		/// <returns>The index at which the value has been added.</returns>
		public virtual int Add(Brivelin.CyMath.Geo2D.BBox2 value) {
			if (this._data.IsUnique)
				this.CheckValueUnique(value);

			int itemCount = this._data.Count; 
			// Grows only when the array is completely full.
			if (itemCount == this._data.Items.Length)
				this._data.EnsureCapacity(itemCount + 1);
			this._data.Items[itemCount] = value;
			// The post-increment returns the index the item was just stored at, and only then
			// raises Count.
			return this._data.Count++;
		}

		int IList.Add(object value) {
			return this.Add((Brivelin.CyMath.Geo2D.BBox2)value);
		}

		/// <summary>
		/// Adds the elements of the specified <see cref="BBox2List"/> 
		/// to the end of the <see cref="BBox2List"/>.
		/// </summary>
		/// <param name="collection">The <see cref="BBox2List"/> whose elements should 
		/// be added to the end of the <see cref="BBox2List"/>.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Parameter <paramref name="collection"/> can not be <see langword="null"/>.
		/// </exception>
		public virtual void AddRange(BBox2List collection) {
			if (collection == null)
				throw new BaseArgumentNullException("collection"); //$NON-NLS-1$
			this.InternalAddRange(collection._data.Items, collection.Count);
		}

		/// <summary>
		/// Adds the elements of the specified <see cref="Brivelin.CyMath.Geo2D.BBox2"/> 
		/// array to the end of the <see cref="BBox2List"/>.
		/// </summary>
		/// <param name="array">The <see cref="Brivelin.CyMath.Geo2D.BBox2"/> array whose elements 
		/// should be added to the end of the <see cref="BBox2List"/>.</param>
		/// <exception cref="BaseArgumentNullException">
		/// Parameter <paramref name="array"/> can not be <see langword="null"/>.
		/// </exception>
		public virtual void AddRange(Brivelin.CyMath.Geo2D.BBox2[] array) {
			if (array == null)
				throw new BaseArgumentNullException("array"); //$NON-NLS-1$
			this.InternalAddRange(array, array.Length);
		}

		/// <summary>
		/// Searches a range of <see cref="BBox2List"/> 
		/// for a item and returns the 
		/// zero-based index of item using the specified comparer.
		/// </summary>
		/// <param name="value"><see cref="Brivelin.CyMath.Geo2D.BBox2"/> to search.</param>
		/// <param name="comparer"><see cref="IComparer"/> implementation to use when 
		/// comparing items; or <see langword="null"/> to use the IComparable 
		/// implementation of each item.</param>
		/// <returns>The zero-based index of item in the sorted <see cref="BBox2List"/>,
		/// if item is found; otherwise, a negative number that is the bitwise 
		/// complement of the index of the next item that is larger than item 
		/// or, if there is no larger item, the bitwise complement of 
		/// <see cref="BBox2List.Count"/>.</returns>
		public int BinarySearch(Brivelin.CyMath.Geo2D.BBox2 value, 
			IComparer comparer) {
			// Searches only the first Count slots, so the null tail does not affect the result.
			// The list must already be sorted by the same comparer.
			return System.Array.BinarySearch(this._data.Items, 0,
				this._data.Count, value, comparer);
		}

		/// <summary>
		/// Searches a range of <see cref="BBox2List"/> 
		/// for a item and returns the 
		/// zero-based index of item using the specified comparer.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to search.</param>
		/// <param name="count">The length of the range to search.</param>
		/// <param name="value"><see cref="Brivelin.CyMath.Geo2D.BBox2"/> to search.</param>
		/// <param name="comparer"><see cref="IComparer"/> implementation to use when 
		/// comparing items; or <see langword="null"/> to use the IComparable 
		/// implementation of each item.</param>
		/// <returns>The zero-based index of item in the sorted <see cref="BBox2List"/>,
		/// if item is found; otherwise, a negative number that is the bitwise 
		/// complement of the index of the next item that is larger than item 
		/// or, if there is no larger item, the bitwise complement of 
		/// <see cref="BBox2List.Count"/>.</returns>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// Parameter <paramref name="index"/> is outside the range 
		/// of valid index in the <see cref="BBox2List"/>.
		/// </exception>
		/// <exception cref="BaseArgumentException">
		/// Parameter <paramref name="count"/> is outside the range 
		/// of valid values.
		/// </exception>
		public int BinarySearch(int index, int count, 
			Brivelin.CyMath.Geo2D.BBox2 value, 
			System.Collections.IComparer comparer) {
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(
					"index", index, "ArgumentOutOfRange_NeedNonNegNum"); //$NON-NLS-1$ //$NON-NLS-2$
			if (count < 0)
				throw new BaseArgumentOutOfRangeException(
					"count", count, "ArgumentOutOfRange_NeedNonNegNum"); //$NON-NLS-1$ //$NON-NLS-2$
			// Together with the two checks above, this keeps the range inside the used items, so
			// unused array slots are never searched.
			if (index + count > this._data.Count)
				throw new BaseArgumentException(
					"Argument_InvalidOffLen");  //$NON-NLS-1$
			return System.Array.BinarySearch(this._data.Items, index, 
				count, value, comparer);
		}

		/// <summary>
		/// Removes all items from a <see cref="BBox2List"/>.
		/// </summary>
		public virtual void Clear() {
			if (this._data.Count == 0)
				return;
			// Clears the used slots so the list no longer holds references to the removed items,
			// and keeps the array at its current size.
			System.Array.Clear(this._data.Items, 0, this._data.Count);
			this._data.Count = 0;
		}

		/// <summary>
		/// Create a shallow copy of a <see cref="BBox2List"/>.
		/// </summary>
		/// <returns>Shallow copy of the <see cref="BBox2List"/>.</returns>
		public virtual object Clone() {
			// The clone shares the item objects with this list, while its array and uniqueness
			// flag are separate.
			BBox2List copy = new BBox2List(this._data.Count);
			System.Array.Copy(this._data.Items, 0, copy._data.Items, 
				0, this._data.Count);
			copy._data.Count = this._data.Count;
			copy._data.IsUnique = this._data.IsUnique;
			return copy;
		}

		/// <summary>
		/// Determines whether a given <see cref="Brivelin.CyMath.Geo2D.BBox2"/> 
		/// is in the <see cref="BBox2List"/>.
		/// </summary>
		/// <param name="value"><see cref="Brivelin.CyMath.Geo2D.BBox2"/> to check.</param>
		/// <returns><see langword="true"/> if the <see cref="Brivelin.CyMath.Geo2D.BBox2"/> 
		/// is found in the <see cref="BBox2List"/>; otherwise, <see langword="false"/>.</returns>
		public bool Contains(Brivelin.CyMath.Geo2D.BBox2 value) {
			return this.IndexOf(value) >= 0;
		}

		bool IList.Contains(object value) {
			return this.Contains((Brivelin.CyMath.Geo2D.BBox2)value);
		}

		/// <summary>
		/// Create a copy of the <see cref="BBox2List"/> and 
		/// its contents.
		/// </summary>
		/// <returns>Copy.</returns>
		public BBox2List Copy() {
			int count = this._data.Count; 
			BBox2List copy = new BBox2List(count);
			Brivelin.CyMath.Geo2D.BBox2[] origin = this._data.Items; 
			Brivelin.CyMath.Geo2D.BBox2[] dest = copy._data.Items; 
			// Each non-null box is cloned, and null entries stay null. The uniqueness flag is not
			// copied here, while Clone does copy it.
			for (int i = 0; i < count; ++i)
				if (origin[i] != null)
					dest[i] = (Brivelin.CyMath.Geo2D.BBox2)origin[i].Clone();
			copy._data.Count = count;
			return copy;
		}

		/// <summary>
		/// Copies the entire <see cref="BBox2List"/> 
		/// to a compatible one-dimensional <see cref="Brivelin.CyMath.Geo2D.BBox2"/> 
		/// array, starting at the beginning of the target array.
		/// </summary>
		/// <param name="array">Array to copy to.</param>
		public void CopyTo(Brivelin.CyMath.Geo2D.BBox2[] array) {
			((IList)this).CopyTo(array, 0);
		}

		/// <summary>
		/// Copies the entire <see cref="BBox2List"/> 
		/// to a compatible one-dimensional <see cref="Brivelin.CyMath.Geo2D.BBox2"/> 
		/// array, starting at the specified index of the target array.
		/// </summary>
		/// <param name="array">Array to copy.</param>
		/// <param name="arrayIndex">Starting array index.</param>
		public void CopyTo(Brivelin.CyMath.Geo2D.BBox2[] array, int arrayIndex) {
			((IList)this).CopyTo(array, arrayIndex);
		}

		void ICollection.CopyTo(Array array, int arrayIndex) {
			this._data.CheckCopyTo(array, arrayIndex);
			// The array's runtime type must accept BBox2 items, otherwise Array.Copy throws.
			System.Array.Copy(this._data.Items, 0, array, arrayIndex, this._data.Count);
		}

		/// <summary>
		/// Returns an enumerator that can iterate through 
		/// a <see cref="BBox2List"/>.
		/// </summary>
		/// <returns><see cref="IBBox2Enumerator"/> for the entire 
		/// <see cref="BBox2List"/>.</returns>
		public IBBox2Enumerator GetEnumerator() {
			return new Enumerator(this._data);
		}

		IEnumerator IEnumerable.GetEnumerator() {
			return this.GetEnumerator();
		}

		/// <summary>
		/// Searches for the specified <see cref="Brivelin.CyMath.Geo2D.BBox2"/> 
		/// and returns the zero-based index of the first occurrence within 
		/// the entire <see cref="BBox2List"/>.
		/// </summary>
		/// <param name="value"><see cref="Brivelin.CyMath.Geo2D.BBox2"/> to locate.</param>
		/// <returns>The zero-based index of the first occurrence of item 
		/// within the entire <see cref="BBox2List"/>, if found; 
		/// otherwise, –1.</returns>
		public int IndexOf(Brivelin.CyMath.Geo2D.BBox2 value) {
			int count = this._data.Count;
			Brivelin.CyMath.Geo2D.BBox2[] items = this._data.Items;
			// A null is matched against null slots, and any other value is matched by reference
			// only, so an equal but separate box is not found.
			if (value == null) {
				for (int i = 0; i < count; ++i)
					if (items[i] == null)
						return i;
				return -1;
			}

			for (int i = 0; i < count; ++i)
				if (object.ReferenceEquals(value, items[i]))
					return i;
			return -1;
		}

		int IList.IndexOf(object value) {
			return this.IndexOf((Brivelin.CyMath.Geo2D.BBox2)value);
		}

		/// <summary>
		/// Inserts an element into the <see cref="BBox2List"/> 
		/// at the specified index.
		/// </summary>
		/// <param name="index">The zero-based index at which value should be inserted.</param>
		/// <param name="value">The <see cref="Brivelin.CyMath.Geo2D.BBox2"/> to insert.</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// Parameter <paramref name="index"/> is outside the range 
		/// of valid indexes in the <see cref="BBox2List"/>.
		/// </exception>
		public virtual void Insert(int index, Brivelin.CyMath.Geo2D.BBox2 value) {
			int itemCount = this._data.Count; 
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(
					"index", index, "ArgumentOutOfRange_NeedNonNegNum"); //$NON-NLS-1$ //$NON-NLS-2$
			// An index equal to Count is allowed and appends at the end.
			if (index > itemCount)
				throw new BaseArgumentOutOfRangeException(
					"index", index, "ArgumentOutOfRange_ListInsert"); //$NON-NLS-1$ //$NON-NLS-2$

			// Duplicates are checked before anything is shifted, so a rejected insert leaves the
			// list unchanged.
			if (this._data.IsUnique)
				this.CheckValueUnique(value);

			if (itemCount == this._data.Items.Length)
				this._data.EnsureCapacity(itemCount + 1);
			// Items from index onward move up one slot to free the target slot. This is skipped
			// when appending.
			if (index < itemCount) 
				System.Array.Copy(this._data.Items, index, 
					this._data.Items, index + 1, (itemCount - index));
			this._data.Items[index] = value;
			this._data.Count++;
		}

		void IList.Insert(int index, object value) {
			this.Insert(index, (Brivelin.CyMath.Geo2D.BBox2)value);
		}

		/// <summary>
		/// Returns read-only <see cref="BBox2List"/> wrapper.
		/// </summary>
		/// <param name="collection">Collection to wrap.</param>
		/// <returns>Read-only wrapper for the specified 
		/// <paramref name="collection"/>.</returns>
		/// <exception cref="BaseArgumentNullException">
		/// Parameter <paramref name="collection"/> 
		/// can not be <see langword="null"/>.
		/// </exception>
		public static BBox2List ReadOnly(BBox2List collection) {
			if (collection == null)
				throw new BaseArgumentNullException("collection"); //$NON-NLS-1$
			// This is a view and not a copy, so later changes to the source show through it.
			return new ReadOnlyBBox2List(collection._data);
		}

		/// <summary>
		/// Removes the first occurrence of a specific 
		/// <see cref="Brivelin.CyMath.Geo2D.BBox2"/> 
		/// from the <see cref="BBox2List"/>.
		/// </summary>
		/// <param name="value">The <see cref="Brivelin.CyMath.Geo2D.BBox2"/> to remove from 
		/// the <see cref="BBox2List"/>.</param>
		public void Remove(Brivelin.CyMath.Geo2D.BBox2 value) {
			int index = this.IndexOf(value);
			if (index >= 0)
				this.RemoveAt(index);
		}

		void IList.Remove(object value) {
			this.Remove((Brivelin.CyMath.Geo2D.BBox2)value);
		}

		/// <summary>
		/// Removes the element at the specified index 
		/// of a <see cref="BBox2List"/>.
		/// </summary>
		/// <param name="index">The zero-based index of the element to 
		/// remove.</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// Parameter <paramref name="index"/> is outside the range 
		/// of valid indexes in the <see cref="BBox2List"/>.
		/// </exception>
		public virtual void RemoveAt(int index) {
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(
					"index", index, "ArgumentOutOfRange_NeedNonNegNum"); //$NON-NLS-1$ //$NON-NLS-2$
			if (index >= this._data.Count)
				throw new BaseArgumentOutOfRangeException(
					"index", index, "ArgumentOutOfRange_Index"); //$NON-NLS-1$ //$NON-NLS-2$

			Data data = this._data;
			// Count is lowered first, so itemCount becomes the index of the old last slot, which
			// the code then clears.
			int itemCount = --data.Count;
			Brivelin.CyMath.Geo2D.BBox2[] items = this._data.Items;
			if (index < itemCount) 
				System.Array.Copy(items, index + 1, items, 
					index, itemCount - index);
			// Clears the vacated last slot so the array keeps no stale reference to it.
			items[itemCount] = null;
		}

		/// <summary>
		/// Removes a range of elements from the <see cref="BBox2List"/>.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range 
		/// of elements to remove.</param>
		/// <param name="count">The number of elements to remove.</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// Parameter <paramref name="index"/> is outside the range 
		/// of valid values.
		/// </exception>
		/// <exception cref="BaseArgumentException">
		/// Parameter <paramref name="count"/> is outside the range 
		/// of valid values.
		/// </exception>
		public virtual void RemoveRange(int index, int count) {
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(
					"index", index, "ArgumentOutOfRange_NeedNonNegNum"); //$NON-NLS-1$ //$NON-NLS-2$
			if (count < 0)
				throw new BaseArgumentOutOfRangeException(
					"count", count, "ArgumentOutOfRange_NeedNonNegNum"); //$NON-NLS-1$ //$NON-NLS-2$
			if (index + count > this._data.Count)
				throw new BaseArgumentException(
					"Argument_InvalidOffLen");  //$NON-NLS-1$

			// A zero count returns only after the range checks, so bad arguments still throw.
			if (count == 0)
				return;
			// After Count is lowered, the items behind the removed range move down, and the freed
			// tail of count slots is then cleared.
			this._data.Count -= count; 
			if (index < this._data.Count) 
				System.Array.Copy(this._data.Items, index + count, 
					this._data.Items, index, this._data.Count - index);
			System.Array.Clear(this._data.Items, this._data.Count, count);
		}

		/// <summary>
		/// Reverses the order of the elements in the entire 
		/// <see cref="BBox2List"/>.
		/// </summary>
		public virtual void Reverse() {
			if (this._data.Count > 1)
				System.Array.Reverse(this._data.Items, 0, this._data.Count);
		}

		/// <summary>
		/// Reverses the order of the elements in the specified range.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to reverse.</param>
		/// <param name="count">The number of elements in the range to reverse.</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// Parameter <paramref name="index"/> is outside the range 
		/// of valid values.
		/// </exception>
		/// <exception cref="BaseArgumentException">
		/// Parameter <paramref name="count"/> is outside the range 
		/// of valid values.
		/// </exception>
		public virtual void Reverse(int index, int count) {
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(
					"index", index, "ArgumentOutOfRange_NeedNonNegNum"); //$NON-NLS-1$ //$NON-NLS-2$
			if (count < 0)
				throw new BaseArgumentOutOfRangeException(
					"count", count, "ArgumentOutOfRange_NeedNonNegNum"); //$NON-NLS-1$ //$NON-NLS-2$
			if (index + count > this._data.Count)
				throw new BaseArgumentException(
					"Argument_InvalidOffLen");  //$NON-NLS-1$
			// Reversing fewer than two items changes nothing, so the call is skipped.
			if (count > 1 && this._data.Count > 1)
				System.Array.Reverse(this._data.Items, index, count);
		}

		/// <summary>
		/// Sorts the elements in the entire <see cref="BBox2List"/>
		/// using the <see cref="Brivelin.CyMath.Geo2D.BBox2"/>
		/// default comparer.
		/// </summary>
		public virtual void Sort() {
			// The generic sort uses BBox2's default comparer, so BBox2 must be comparable or the
			// sort throws.
			if (this._data.Count > 1)
				System.Array.Sort<Brivelin.CyMath.Geo2D.BBox2>(
					this._data.Items, 0, this._data.Count);
		}

		/// <summary>
		/// Sorts the elements in the entire <see cref="BBox2List"/>
		/// using the specified comparer.
		/// </summary>
		/// <param name="comparer">IComparer implementation to use when 
		/// comparing items; or <see langword="null"/> to use the IComparable 
		/// implementation of each item.</param>
		public virtual void Sort(IComparer comparer) {
			if (this._data.Count > 1)
				System.Array.Sort(this._data.Items, 0, this._data.Count, 
					comparer);
		}

		/// <summary>
		/// Sorts the elements in a range using the specified comparer.
		/// </summary>
		/// <param name="index">The zero-based starting index of the range to sort.</param>
		/// <param name="count">The length of the range to sort.</param>
		/// <param name="comparer">IComparer implementation to use when 
		/// comparing items, or <see langword="null"/> to use the IComparable 
		/// implementation of each item.</param>
		/// <exception cref="BaseArgumentOutOfRangeException">
		/// Parameter <paramref name="index"/> is outside the range 
		/// of valid values.
		/// </exception>
		/// <exception cref="BaseArgumentException">
		/// Parameter <paramref name="count"/> is outside the range 
		/// of valid values.
		/// </exception>
		public virtual void Sort(int index, int count, IComparer comparer) {
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(
					"index", index, "ArgumentOutOfRange_NeedNonNegNum"); //$NON-NLS-1$ //$NON-NLS-2$
			if (count < 0)
				throw new BaseArgumentOutOfRangeException(
					"count", count, "ArgumentOutOfRange_NeedNonNegNum"); //$NON-NLS-1$ //$NON-NLS-2$
			if (index + count > this._data.Count)
				throw new BaseArgumentException(
					"Argument_InvalidOffLen");  //$NON-NLS-1$
			if (count > 1 && this._data.Count > 1)
				System.Array.Sort(this._data.Items, index, count, comparer);
		}

		/// <summary>
		/// Copies the elements of the collection to a new array.
		/// </summary>
		/// <returns>An array containing a copy of the collection elements.</returns>
		public Brivelin.CyMath.Geo2D.BBox2[] ToArray() {
			Brivelin.CyMath.Geo2D.BBox2[] array = new Brivelin.CyMath.Geo2D.BBox2[this._data.Count];
			System.Array.Copy(this._data.Items, array, this._data.Count);
			return array;
		}

		/// <summary>
		/// Sets the capacity to the actual number of items in the <see cref="BBox2List"/>.
		/// </summary>
		public virtual void TrimToSize() {
			this._data.Capacity(this._data.Count);
		}
		#endregion // public methods
		#endregion

		#region private methods
		private void InternalAddRange(Brivelin.CyMath.Geo2D.BBox2[] array, int count) {
			// Adding an empty range does nothing at all, including the uniqueness check.
			if (count == 0)
				return;
			// Checks each of the first count incoming items against the current list and against
			// the items before it in the range, before any are added.
			if (this._data.IsUnique)
				for (int i = 0; i < count; ++i) {
					this.CheckValueUnique(array[i]);
					for (int j = 0; j < i; ++j)
						if (object.ReferenceEquals(array[i], array[j]))
							throw new BaseNotSupportedException(
								"Object already present in collection."); //$NON-NLS-1$
				}
			if (this._data.Count + count > this._data.Items.Length)
				this._data.EnsureCapacity(this._data.Count + count);
			// Copies the first count elements of the source array and ignores any others.
			System.Array.Copy(array, 0, this._data.Items, this._data.Count, count);
			this._data.Count += count;
		}

		private void CheckReferences() {
			Brivelin.CyMath.Geo2D.BBox2[] items = this._data.Items;
			// Works from the end down to index 1. When IndexOf finds an item at an earlier
			// position than its own, that earlier position is a duplicate. Index 0 has nothing
			// before it and needs no check.
			for (int i = this._data.Count - 1; i > 0; i--)
				if(this.IndexOf(items[i]) < i)
					throw new InvalidOperationException(
						"Object duplicate detected in the collection.");  //$NON-NLS-1$
		}
		
		private void CheckValueUnique(Brivelin.CyMath.Geo2D.BBox2 value) {
			if (this.IndexOf(value) >= 0)
				throw new BaseNotSupportedException(
					"Object already present in collection."); //$NON-NLS-1$
		}
		
		/// <summary>
		/// Used by the indexer setter. The value is allowed if the only place it is found is the
		/// slot being replaced.
		/// </summary>
		private void CheckValueUnique(Brivelin.CyMath.Geo2D.BBox2 value, int index) {
			int i = this.IndexOf(value);
			if (i >= 0 && i != index)
				throw new BaseNotSupportedException(
					"Object already present in collection."); //$NON-NLS-1$
		}
		#endregion //private methods

		[ObfuscatorAttribute]
		private readonly Data _data;
	}
}
