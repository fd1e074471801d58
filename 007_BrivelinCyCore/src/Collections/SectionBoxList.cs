/*
 * Provides a growable, array-backed list of SectionBox items with optional uniqueness checks,
 * range operations, sorting, searching and a read-only view. All state lives in a nested Data
 * object that holds the array, the live count and the uniqueness flag. The list, its enumerators
 * and any wrapper made by ReadOnly share that one Data instance, so a wrapper sees later changes
 * made through the list it came from. Mutating methods grow the array through Data.EnsureCapacity
 * before writing, and they keep every slot past Count null. While IsUnique is set, each add,
 * insert and indexed set first calls an EnsureUnique overload, which searches with IndexOf and
 * throws on a duplicate.
 */
using System;
using System.Collections;
using NineRays.Obfuscator;
using Brivelin.CyCore.Sections;

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Clone copies only the element references, while Copy clones each non-null element, so
	/// callers pick between a shallow and a deep copy.
	/// </summary>
	[Serializable]
	public class SectionBoxList : ISectionBoxList, IList, System.ICloneable
	{
		/// <summary>
		/// The reference is fixed for the list's lifetime, but the array, count and flag inside it
		/// change. A read-only wrapper built on the same Data therefore stays in step with this
		/// list.
		/// </summary>
		[NotObfuscate]
		private readonly Data _data;
		#region Constructors
		/// <summary>
		/// Starts with 16 empty slots, so the first 16 adds need no reallocation.
		/// </summary>
		public SectionBoxList()
		{
			this._data = new Data();
			this._data.Items = new SectionBox[Data.DefaultCapacity];
		}

		/// <summary>
		/// A capacity of 0 is allowed and yields an empty array. The first Add then grows it to
		/// DefaultCapacity through EnsureCapacity.
		/// </summary>
		public SectionBoxList( int capacity )
		{
			if (capacity < 0)
				throw new ArgumentOutOfRangeException( @"capacity", capacity, Intl.GetString("ErrorMessages.CannotBeNegative") );

			this._data = new Data();
			this._data.Items = new SectionBox[capacity];
		}

		/// <summary>
		/// The new array is sized exactly to the source count. The private AddRange then copies
		/// only the live slots, not the source's spare capacity.
		/// </summary>
		public SectionBoxList( SectionBoxList collection )
		{
			if (collection == null)
				throw new ArgumentNullException( @"collection" );

			this._data = new Data();
			this._data.Items = new SectionBox[collection.Count];
			this.AddRange( collection._data.Items, collection.Count );
		}

		/// <summary>
		/// The array is sized to the input length, so the AddRange that follows never has to
		/// reallocate. Null entries in the input are copied as they are.
		/// </summary>
		public SectionBoxList( SectionBox[] array )
		{
			if (array == null)
				throw new ArgumentNullException( @"array" );

			this._data = new Data();
			this._data.Items = new SectionBox[array.Length];
			this.AddRange( array, array.Length );
		}

		/// <summary>
		/// Adopts an existing Data instead of creating one. ReadOnlyBoxList uses this so that it
		/// shares storage with the list it wraps.
		/// </summary>
		private SectionBoxList( Data data )
		{
			this._data = data;
		}
		#endregion

		#region Properties
		public virtual int Capacity
		{
			get
			{
				return this._data.Items.Length;
			}
			// Values below Count are rejected so that no live item is dropped. Setting 0 on an
			// empty list goes to SetCapacity's zero case, which installs a fresh 16-slot array.
			set
			{
				if (value < this._data.Count)
					throw new ArgumentOutOfRangeException( @"value", value, Intl.GetString("ErrorMessages.CannotBeLessThanCount") );

				this._data.SetCapacity( value );
			}
		}

		public int Count
		{
			get
			{
				return this._data.Count;
			}
		}

		public virtual bool IsFixedSize
		{
			get
			{
				return false;
			}
		}

		public virtual bool IsReadOnly
		{
			get
			{
				return false;
			}
		}

		public bool IsSynchronized
		{
			get
			{
				return false;
			}
		}

		public virtual bool IsUnique
		{
			get
			{
				return this._data.IsUnique;
			}
			// Turning the flag on first scans the current items, so a list that already holds
			// duplicates throws and the flag stays false. Turning it off needs no check.
			set
			{
				if (value == this._data.IsUnique)
					return;

				if (value)
					this.EnsureUnique();

				this._data.IsUnique = value;
			}
		}

		public virtual SectionBox this[ int index ]
		{
			get
			{
				if (index < 0)
					throw new ArgumentOutOfRangeException( @"index", index, Intl.GetString("ErrorMessages.CannotBeNegative") );

				if (index >= this._data.Count)
					throw new ArgumentOutOfRangeException( @"index", index, Intl.GetString("ErrorMessages.ExceedsCount") );

				return this._data.Items[index];
			}
			// The two-argument EnsureUnique lets a value be stored back into the slot it already
			// occupies. It still rejects the value if it sits at any other index.
			set
			{
				if (index < 0)
					throw new ArgumentOutOfRangeException( @"index", index, Intl.GetString("ErrorMessages.CannotBeNegative") );

				if (index >= this._data.Count)
					throw new ArgumentOutOfRangeException( @"index", index, Intl.GetString("ErrorMessages.ExceedsCount") );

				if (this._data.IsUnique)
					this.EnsureUnique( value, index );

				this._data.Items[index] = value;
			}
		}

		/// <summary>
		/// A value that is not a SectionBox fails the cast with InvalidCastException before any
		/// bounds check runs.
		/// </summary>
		object IList.this[ int index ]
		{
			get
			{
				return this[index];
			}
			set
			{
				this[index] = (SectionBox) value;
			}
		}

		/// <summary>
		/// Returns the shared Data, so a list and its read-only wrapper lock on the same object.
		/// </summary>
		public object SyncRoot
		{
			get
			{
				return this._data;
			}
		}
		#endregion

		#region Methods
		#region Add
		/// <summary>
		/// Returns the index of the new item. The post-increment yields the old Count: with 3
		/// items, the value goes into slot 3, 3 is returned and Count becomes 4.
		/// </summary>
		public virtual int Add( SectionBox value )
		{
			if (this._data.IsUnique)
				this.EnsureUnique( value );

			int index = this._data.Count;

			if (index == this._data.Items.Length)
				this._data.EnsureCapacity( index + 1 );

			this._data.Items[index] = value;
			return this._data.Count++;
		}

		int IList.Add( object value )
		{
			return this.Add( (SectionBox) value );
		}

		public virtual void AddRange( SectionBoxList collection )
		{
			if (collection == null)
				throw new ArgumentNullException( @"collection" );

			this.AddRange( collection._data.Items, collection.Count );
		}

		public virtual void AddRange( SectionBox[] array )
		{
			if (array == null)
				throw new ArgumentNullException( @"array" );

			this.AddRange( array, array.Length );
		}

		/// <summary>
		/// With uniqueness on, each incoming item is checked against the current items and against
		/// the earlier items of the same input. Every check finishes before anything is copied, so
		/// a duplicate throws and leaves the list unchanged.
		/// </summary>
		private void AddRange( SectionBox[] array, int count )
		{
			if (count == 0)
				return;

			if (this._data.IsUnique)
				for (int i = 0; i < count; ++i)
				{
					this.EnsureUnique( array[i] );
					for (int j = 0; j < i; ++j)
						if (array[i] == null ? array[j] == null : array[i].Equals( array[j] ))
							throw new NotSupportedException(Intl.GetString("ErrorMessages.CannotAddDupeWhenUnique", @"SectionBox"));
				}

			// Growth goes at least to the exact need. For example, 10 items in a 16-slot array
			// plus 40 more needs 50; doubling gives only 32, so EnsureCapacity uses 50.
			if (this._data.Count + count > this._data.Items.Length)
				this._data.EnsureCapacity( this._data.Count + count );

			Array.Copy( array, 0, this._data.Items, this._data.Count, count );
			this._data.Count += count;
		}
		#endregion

		/// <summary>
		/// Searches only the live slots. The items must already be sorted by the same comparer, and
		/// a miss returns the bitwise complement of the insertion point, as Array.BinarySearch
		/// does.
		/// </summary>
		public int BinarySearch( SectionBox value, IComparer comparer )
		{
			return Array.BinarySearch( this._data.Items, 0, this._data.Count, value, comparer );
		}

		public int BinarySearch( int index, int count, SectionBox value, IComparer comparer )
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException( @"index", index, Intl.GetString("ErrorMessages.CannotBeNegative") );

			if (count < 0)
				throw new ArgumentOutOfRangeException( @"count", count, Intl.GetString("ErrorMessages.CannotBeNegative") );

			// The check rejects a range running past Count even when it would still fit in the
			// array's spare slots. Example: with Count 5, index 3 and count 3 ends at 6 and
			// throws.
			if (index + count > this._data.Count)
				throw new ArgumentException(Intl.GetString("ErrorMessages.ExceedsCount"));

			return Array.BinarySearch( this._data.Items, index, count, value, comparer );
		}

		public virtual void Clear()
		{
			if (this._data.Count == 0)
				return;

			// Nulls the live slots so the array keeps no references, but leaves the capacity as it
			// is.
			Array.Clear( this._data.Items, 0, this._data.Count );
			this._data.Count = 0;
		}

		/// <summary>
		/// The clone's array is sized to Count, not to this list's capacity. The uniqueness flag is
		/// carried over.
		/// </summary>
		public virtual object Clone()
		{
			SectionBoxList clone = new SectionBoxList( this._data.Count );
			Array.Copy( this._data.Items, 0, clone._data.Items, 0, this._data.Count );
			clone._data.Count = this._data.Count;
			clone._data.IsUnique = this._data.IsUnique;
			return clone;
		}

		public bool Contains( SectionBox value )
		{
			return this.IndexOf( value ) >= 0;
		}

		bool IList.Contains( object value )
		{
			return this.Contains( (SectionBox) value );
		}

		/// <summary>
		/// Elements are cloned one by one, and null slots stay null. IsUnique on the new list keeps
		/// its default of false.
		/// </summary>
		public SectionBoxList Copy()
		{
			int count = this._data.Count;
			SectionBoxList clone = new SectionBoxList( count );
			SectionBox[] items = this._data.Items;
			SectionBox[] itemsClone = clone._data.Items;
			for (int i = 0; i < count; ++i)
			{
				if (items[i] != null)
					itemsClone[i] = (SectionBox) items[i].Clone();
			}
			clone._data.Count = count;
			return clone;

		}

		public void CopyTo( SectionBox[] array )
		{
			( (ICollection) this ).CopyTo( array, 0 );
		}

		public void CopyTo( SectionBox[] array, int arrayIndex )
		{
			( (ICollection) this ).CopyTo( array, arrayIndex );
		}

		void ICollection.CopyTo( Array array, int index )
		{
			// Validation comes before the copy, so a target that is too small throws without
			// writing any element.
			this._data.CheckTargetArray( array, index );
			Array.Copy( this._data.Items, 0, array, index, this._data.Count );
		}

		public ISectionBoxEnumerator GetEnumerator()
		{
			return new Enumerator( this._data );
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return (IEnumerator) this.GetEnumerator();
		}

		/// <summary>
		/// Null is handled in its own branch, so a null item can be found and value.Equals is never
		/// called on null. Otherwise equality is decided by the value's Equals.
		/// </summary>
		public int IndexOf( SectionBox value )
		{
			int count = this._data.Count;
			SectionBox[] items = this._data.Items;

			if (value == null)
			{
				for (int i = 0; i < count; ++i)
				{
					if (items[i] == null)
						return i;
				}
				return -1;
			}

			for (int i = 0; i < count; ++i)
			{
				if (value.Equals( items[i] ))
					return i;
			}

			return -1;
		}

		int IList.IndexOf( object value )
		{
			return this.IndexOf( (SectionBox) value );
		}

		/// <summary>
		/// An index equal to Count is accepted and appends at the end. The uniqueness check runs
		/// before the array grows or shifts, so a rejected value leaves the list untouched.
		/// </summary>
		public virtual void Insert( int index, SectionBox value )
		{
			int count = this._data.Count;

			if (index < 0)
				throw new ArgumentOutOfRangeException( @"index", index, Intl.GetString("ErrorMessages.CannotBeNegative") );

			if (index > count)
				throw new ArgumentOutOfRangeException( @"index", index, Intl.GetString("ErrorMessages.ExceedsCount2") );

			if (this._data.IsUnique)
				this.EnsureUnique( value );

			if (count == this._data.Items.Length)
				this._data.EnsureCapacity( count + 1 );

			// Shifts the tail one slot to the right to open the gap. Array.Copy handles the
			// overlap within the same array correctly.
			if (index < count)
				Array.Copy( this._data.Items, index, this._data.Items, index + 1, count - index );

			this._data.Items[index] = value;
			++this._data.Count;
		}

		void IList.Insert( int index, object value )
		{
			this.Insert( index, (SectionBox) value );
		}

		/// <summary>
		/// Wraps the same Data rather than a copy. Later changes made through the original list
		/// show through the wrapper.
		/// </summary>
		public static SectionBoxList ReadOnly( SectionBoxList collection )
		{
			if (collection == null)
				throw new ArgumentNullException( @"collection" );

			return new ReadOnlyBoxList( collection._data );
		}

		/// <summary>
		/// Removes only the first match found by IndexOf. A value that is absent is ignored without
		/// an error.
		/// </summary>
		public void Remove( SectionBox value )
		{
			int index = this.IndexOf( value );

			if (index >= 0)
				this.RemoveAt( index );
		}

		void IList.Remove( object value )
		{
			this.Remove( (SectionBox) value );
		}

		public virtual void RemoveAt( int index )
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException( @"index", index, Intl.GetString("ErrorMessages.CannotBeNegative") );

			if (index >= this._data.Count)
				throw new ArgumentOutOfRangeException( @"index", index, Intl.GetString("ErrorMessages.ExceedsCount") );

			// Count is decremented first, and the freed last slot is then nulled. Example: with 5
			// items, removing index 1 sets Count to 4, moves items 2..4 down to 1..3 and clears
			// slot 4.
			int count = --this._data.Count;
			SectionBox[] items = this._data.Items;
			if (index < count)
				Array.Copy( items, index + 1, items, index, count - index );
			items[count] = null;
		}

		public virtual void RemoveRange( int index, int count )
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException( @"index", index, Intl.GetString("ErrorMessages.CannotBeNegative") );

			if (count < 0)
				throw new ArgumentOutOfRangeException( @"count", count, Intl.GetString("ErrorMessages.CannotBeNegative") );

			if (index + count > this._data.Count)
				throw new ArgumentException(Intl.GetString("ErrorMessages.ExceedsCount"));

			if (count == 0)
				return;

			// Example: with Count 10, index 2 and count 3, Count becomes 7. Items 5..9 move to
			// 2..6, and slots 7..9 are cleared.
			this._data.Count -= count;

			if (index < this._data.Count)
				Array.Copy( this._data.Items, index + count, this._data.Items, index, this._data.Count - index );

			Array.Clear( this._data.Items, this._data.Count, count );
		}

		public virtual void Reverse()
		{
			if (this._data.Count > 1)
				Array.Reverse( this._data.Items, 0, this._data.Count );
		}

		public virtual void Reverse( int index, int count )
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException( @"index", index, Intl.GetString("ErrorMessages.CannotBeNegative") );

			if (count < 0)
				throw new ArgumentOutOfRangeException( @"count", count, Intl.GetString("ErrorMessages.CannotBeNegative") );

			if (index + count > this._data.Count)
				throw new ArgumentException(Intl.GetString("ErrorMessages.ExceedsCount"));

			// Ranges of zero or one element are left alone because reversing them changes nothing.
			if (count > 1 && this._data.Count > 1)
				Array.Reverse( this._data.Items, index, count );
		}

		public virtual void Sort()
		{
			// The default sort needs each SectionBox to implement IComparable, or Array.Sort
			// throws.
			if (this._data.Count > 1)
				Array.Sort( this._data.Items, 0, this._data.Count );
		}

		public virtual void Sort( IComparer comparer )
		{
			if (this._data.Count > 1)
				Array.Sort( this._data.Items, 0, this._data.Count, comparer );
		}

		public virtual void Sort( int index, int count, IComparer comparer )
		{
			if (index < 0)
				throw new ArgumentOutOfRangeException( @"index", index, Intl.GetString("ErrorMessages.CannotBeNegative") );

			if (count < 0)
				throw new ArgumentOutOfRangeException( @"count", count, Intl.GetString("ErrorMessages.CannotBeNegative") );

			if (index + count > this._data.Count)
				throw new ArgumentException(Intl.GetString("ErrorMessages.ExceedsCount"));

			if (count > 1 && this._data.Count > 1)
				Array.Sort( this._data.Items, index, count, comparer );
		}

		public SectionBox[] ToArray()
		{
			SectionBox[] array = new SectionBox[this._data.Count];
			Array.Copy( this._data.Items, array, this._data.Count );
			return array;
		}

		/// <summary>
		/// On an empty list this goes to SetCapacity(0), which installs a 16-slot array instead of
		/// an empty one.
		/// </summary>
		public virtual void TrimToSize()
		{
			this._data.SetCapacity( this._data.Count );
		}
		#endregion
		#region Private methods

		/// <summary>
		/// Scans from the end and throws when an item's first occurrence lies at a lower index.
		/// Nothing is changed here; the caller sets the flag only after this returns.
		/// </summary>
		private void EnsureUnique()
		{
			SectionBox[] items = this._data.Items;
			for (int i = this._data.Count - 1; i > 0; --i)
				if (this.IndexOf( items[i] ) < i)
					throw new InvalidOperationException( Intl.GetString("ErrorMessages.CannotMakeUnique", @"SectionBox") );
		}

		private void EnsureUnique( SectionBox value )
		{
			if (this.IndexOf( value ) >= 0)
				throw new NotSupportedException(Intl.GetString("ErrorMessages.CannotAddDupeWhenUnique", @"SectionBox"));
		}

		/// <summary>
		/// Passes when the value is absent or is found exactly at the slot being overwritten.
		/// </summary>
		private void EnsureUnique( SectionBox value, int index )
		{
			int oldIndex = this.IndexOf( value );
			if (oldIndex >= 0)
			{
				if (oldIndex != index)
					throw new NotSupportedException(Intl.GetString("ErrorMessages.CannotAddDupeWhenUnique", @"SectionBox"));
			}
		}
		#endregion

		#region Class Data

		/// <summary>
		/// Shared storage for a list, its enumerators and any read-only wrapper. Only the first
		/// Count slots of Items are live.
		/// </summary>
		[Serializable, NotObfuscate]
		private sealed class Data
		{
			#region Constants
			[NotObfuscate]
			public const int DefaultCapacity = 16;
			#endregion
			#region Public fields
			[NotObfuscate]
			public SectionBox[] Items;
			[NotObfuscate]
			public int Count;
			[NotObfuscate]
			public bool IsUnique;
			#endregion

			#region Methods
			/// <summary>
			/// The early return lets an empty list copy into an empty array, which the
			/// arrayIndex-less-than-Length check would otherwise reject.
			/// </summary>
			public void CheckTargetArray( Array array, int arrayIndex )
			{
				if (array == null)
					throw new ArgumentNullException( @"array" );

				if (array.Rank > 1)
					throw new ArgumentException(Intl.GetString("ErrorMessages.MustBeOneDimensional", @"array"), @"array");

				if (arrayIndex == 0 && this.Count == 0)
					return;

				if (arrayIndex < 0)
					throw new ArgumentOutOfRangeException( @"arrayIndex", arrayIndex, Intl.GetString("ErrorMessages.CannotBeNegative") );

				if (arrayIndex >= array.Length)
					throw new ArgumentException(Intl.GetString("ErrorMessages.MustBeLessThan"), @"arrayIndex");

				if (this.Count > array.Length - arrayIndex)
					throw new ArgumentException(Intl.GetString("ErrorMessages.CannotCopyToArray"), @"array");
			}

			/// <summary>
			/// Doubles the current length, or starts at DefaultCapacity from an empty array, then
			/// raises the result to the requested size if needed. Example: length 16 and need 17
			/// gives 32.
			/// </summary>
			public void EnsureCapacity( int capacity )
			{
				int newCapacity = ( this.Items.Length == 0 ? DefaultCapacity : this.Items.Length * 2 );
				if (newCapacity < capacity)
					newCapacity = capacity;

				SetCapacity( newCapacity );
			}

			/// <summary>
			/// Copies only the first Count items into the new array. The zero case allocates
			/// DefaultCapacity slots and copies nothing.
			/// </summary>
			public void SetCapacity( int newCapacity )
			{
				if (newCapacity == this.Items.Length)
					return;

				if (newCapacity == 0)
				{
					this.Items = new SectionBox[DefaultCapacity];
					return;
				}

				SectionBox[] newItems = new SectionBox[newCapacity];
				Array.Copy( this.Items, newItems, this.Count );

				this.Items = newItems;
			}
			#endregion
		}

		#endregion

		#region Class Enumerator

		/// <summary>
		/// Remembers Count when it is created. MoveNext throws if the list has since grown or
		/// shrunk; changes that keep Count the same, such as sorting or setting an element, are not
		/// detected.
		/// </summary>
		[Serializable]
		private sealed class Enumerator : ISectionBoxEnumerator, IEnumerator
		{
			private readonly Data _data;
			private int _count;
			private int _index;

			internal Enumerator( Data data )
			{
				this._data = data;
				this._count = data.Count;
				this._index = -1;
			}

			public SectionBox Current
			{
				get
				{
					// The bounds are checked against the live Count, so reading before the first
					// MoveNext or after the end throws.
					if (this._index < 0 || this._index >= this._data.Count)
						throw new InvalidOperationException(Intl.GetString("ErrorMessages.EnumerationOutOfRange"));

					return this._data.Items[this._index];
				}
			}

			object IEnumerator.Current
			{
				get
				{
					return this.Current;
				}
			}

			public bool MoveNext()
			{
				if (this._count != this._data.Count)
					throw new InvalidOperationException(Intl.GetString("ErrorMessages.CollectionModify"));

				// Advances first, then compares with the count remembered at creation. A list of 2
				// gives true, true, then false.
				return ++this._index < this._count;
			}

			/// <summary>
			/// Takes a new count snapshot, so after Reset the enumerator works against the list's
			/// current size.
			/// </summary>
			public void Reset()
			{
				this._count = this._data.Count;
				this._index = -1;
			}
		}
		#endregion

		#region Class ReadOnlySectionBoxList

		/// <summary>
		/// Every mutating virtual member throws NotSupportedException, while reads pass through to
		/// the shared Data. Methods that are not virtual, such as Remove, still route through the
		/// overridden RemoveAt and throw there.
		/// </summary>
		private sealed class ReadOnlyBoxList : SectionBoxList
		{
			public ReadOnlyBoxList( Data data ) : base( data )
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
					throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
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
					throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
				}
			}

			public override SectionBox this[ int index ]
			{
				get
				{
					return base[index];
				}
				set
				{
					throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
				}
			}

			public override int Add( SectionBox value )
			{
				throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
			}

			public override void AddRange( SectionBoxList collection )
			{
				throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
			}

			public override void AddRange( SectionBox[] array )
			{
				throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
			}

			public override void Clear()
			{
				throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
			}

			/// <summary>
			/// The base Clone builds an independent copy of the data, which is then wrapped again.
			/// The clone stays read-only but no longer follows the original list.
			/// </summary>
			public override object Clone()
			{
				return new ReadOnlyBoxList( ( (SectionBoxList) base.Clone() )._data );
			}

			public override void Insert( int index, SectionBox value )
			{
				throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
			}

			public override void RemoveAt( int index )
			{
				throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
			}

			public override void RemoveRange( int index, int count )
			{
				throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
			}

			public override void Reverse()
			{
				throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
			}

			public override void Reverse( int index, int count )
			{
				throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
			}

			public override void Sort()
			{
				throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
			}

			public override void Sort( IComparer comparer )
			{
				throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
			}

			public override void Sort( int index, int count, IComparer comparer )
			{
				throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
			}

			public override void TrimToSize()
			{
				throw new NotSupportedException(Intl.GetString("ErrorMessages.CollectionReadOnly"));
			}
		}
		#endregion
	}
}
