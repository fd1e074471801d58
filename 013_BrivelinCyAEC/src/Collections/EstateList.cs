/*
 * Keeps BEstate references in a growable array plus a count, as a typed IList with an optional
 * mode that rejects a reference already present. All storage and flags live in one nested Data
 * object. The list, its enumerators and any ReadOnly wrapper all hold that same Data, so a wrapper
 * sees later changes made through the list it came from. Lookups compare references, not Equals.
 * Every uniqueness check runs before any slot is written, so a rejected call leaves the list
 * unchanged.
 */
using System;
using System.Collections;
using System.Security.Permissions;
using NineRays.Obfuscator;

using Brivelin.CyAEC.Model;
using Brivelin.PrilaZo;

namespace Brivelin.CyAEC.Collections
{
	[Serializable]
	public class EstateList: IEstateList, IEstateCollection, IList, ICollection, IEnumerable, ICloneable
	{
		/// <summary>
		/// The one piece of state; slots at index Count and above are kept null.
		/// </summary>
		[NotObfuscateAttribute]
		readonly Data _data;

		/// <summary>
		/// Private so only ReadOnlyList can wrap an existing Data instead of copying it.
		/// </summary>
		EstateList (
			Data d)
		{
			_data = d;
		}
		
		public EstateList () 
		{
			_data = new Data ();
			_data.Items = new BEstate[Data.DefaultCapacity];
		}

		public EstateList (
			int capacity)
		{
			if (capacity < 0) throw new BaseArgumentOutOfRangeException (Resources.ArgName_capacity, capacity, Resources.ArgValueMustBeNonNegative);
			_data = new Data ();
			// A capacity of 0 gives an empty array; the first Add then grows it to DefaultCapacity
			// through EnsureCapacity.
			_data.Items = new BEstate[capacity];
		}

		public EstateList (
			EstateList collection)
		{
			if (collection == null) throw new BaseArgumentNullException (Resources.ArgName_collection);
			_data = new Data ();
			_data.Items = new BEstate[collection.Count];
			// Only the first Count slots of the source are read, so its spare capacity is ignored.
			AddWithResize (collection._data.Items, collection.Count);
		}

		public EstateList (
			BEstate[] array)
		{
			if (array == null) throw new BaseArgumentNullException (Resources.ArgName_array);
			_data = new Data ();
			_data.Items = new BEstate[array.Length];
			AddWithResize (array, array.Length);
		}

		public virtual int Capacity {
			get {
				return _data.Items.Length; 
			}
			set {
				// The new capacity must hold every current element; a value of 0 on an empty list
				// ends up as DefaultCapacity through SetCapacity.
				if (value < _data.Count)
					throw new BaseArgumentOutOfRangeException (Resources.ArgName_value, value, Resources.ArgValueMustBeNonNegative);
				_data.SetCapacity (value);
			}
		}

		public int Count {
			get {return _data.Count;}
		}

		public virtual bool IsFixedSize {
			get {return false;}
		}

		public virtual bool IsReadOnly {
			get {return false;}
		}

		public bool IsSynchronized {
			get {return false;} 
		}

		public virtual bool IsUnique {
			get {return _data.IsUnique;}
			set {
				// Setting the same value does nothing, so an existing list is not rescanned.
				if (value == _data.IsUnique) 
					return;
				// The flag changes only after the scan passes; if a duplicate makes the scan
				// throw, the list stays non-unique.
				if (value)
					EnsureUniqueness ();
				_data.IsUnique = value;
			}
		}

		public virtual BEstate this[int index] {
			get {
				if (index < 0) 
					throw new BaseArgumentOutOfRangeException (Resources.ArgName_index, index, Resources.ArgValueMustBeNonNegative);
				if (index >= _data.Count) 
					throw new BaseArgumentOutOfRangeException (Resources.ArgName_index, index, Resources.ArgValueMustBeLessThanCount);
				return _data.Items[index];
			}
			set	{
				if (index < 0) 
					throw new BaseArgumentOutOfRangeException (Resources.ArgName_index, index, Resources.ArgValueMustBeNonNegative);
				if (index >= _data.Count) 
					throw new BaseArgumentOutOfRangeException (Resources.ArgName_index, index, Resources.ArgValueMustBeLessThanCount);
				// Passing index lets a reference be stored again at the slot it already holds.
				// Storing it anywhere else throws.
				if (_data.IsUnique) 
					EnsureUniqueness (value, index);
				_data.Items[index] = value;
			}
		}

		object IList.this[int index] {
			get {return this[index];}
			set	{this[index] = (BEstate)value;}
		}

		public object SyncRoot {
			// This returns the shared Data, so a list and its read-only wrappers lock on the same
			// object.
			get {return _data;}
		}

		
		public virtual int Add (
			BEstate value)
		{
			if (_data.IsUnique)
				EnsureUniqueness (value);
			int N = _data.Count;
			// The array grows only when it is full.
			if (N == _data.Items.Length)
				_data.EnsureCapacity (N+1);
			_data.Items[N] = value;
			// The post-increment returns the old count, which is the index of the new item.
			return _data.Count++;
		}

		int IList.Add (
			object value)
		{
			return Add ((BEstate)value);
		}

		public virtual void AddRange (
			EstateList collection)
		{
			if (collection == null) throw new BaseArgumentNullException (Resources.ArgName_collection);
			AddWithResize (collection._data.Items, collection.Count);
		}

		public virtual void AddRange (
			BEstate[] array)
		{
			if (array == null) throw new BaseArgumentNullException (Resources.ArgName_array);
			AddWithResize (array, array.Length);
		}

		public int BinarySearch (
			BEstate value,
			IComparer comparer)
		{
			// The first Count items must already be sorted by comparer. As with
			// Array.BinarySearch, a miss returns the bitwise complement of the insertion point.
			return System.Array.BinarySearch (_data.Items, 0, _data.Count, value, comparer);
		}

		public int BinarySearch (
			int index, 
			int count, 
			BEstate value,
			IComparer comparer)
		{
			if (index < 0) throw new BaseArgumentOutOfRangeException (Resources.ArgName_index, index, Resources.ArgValueMustBeNonNegative);
			if (count < 0) throw new BaseArgumentOutOfRangeException (Resources.ArgName_count, count, Resources.ArgValueMustBeNonNegative);
			if (index + count > _data.Count) throw new ArgumentException (Resources.ArgSizeNotFitArray);
			
			return System.Array.BinarySearch (
				_data.Items, 
				index, 
				count, 
				value, 
				comparer);
		}

		public virtual void Clear () 
		{
			if (_data.Count == 0) return;
			
			// The used slots are nulled so the list no longer holds those references. Capacity is
			// kept.
			System.Array.Clear (_data.Items, 0, _data.Count);
			_data.Count = 0;
		}

		public virtual object Clone () 
		{
			// Shallow copy: the same element references and the same IsUnique flag, in a new Data
			// of exact size.
			EstateList response = new EstateList (_data.Count);
			System.Array.Copy (_data.Items, 0, response._data.Items, 0, _data.Count);
			response._data.Count = _data.Count;
			response._data.IsUnique = _data.IsUnique;
			return response;
		}

		public bool Contains (
			BEstate value)
		{
			return IndexOf (value) >= 0;
		}

		bool IList.Contains (
			object value)
		{
			return Contains ((BEstate)value);
		}

		public EstateList Copy ()
		{
			int count = _data.Count;
			EstateList response = new EstateList (count);
			BEstate[] array1 = _data.Items;
			BEstate[] array2 = response._data.Items;
			// Deep copy: each non-null element is replaced by its own Clone, and null slots stay
			// null.
			for (int i = 0; i < count; i++) 
				if ((object)array1[i] != null)
					array2[i] = (BEstate)array1[i].Clone();
			response._data.Count = count;
			return response;
		}

		public void CopyTo (
			BEstate[] array) 
		{
			CopyTo (array, 0);
		}

		public void CopyTo (
			BEstate[] array, 
			int arrayIndex)
		{
			((ICollection)this).CopyTo (array, arrayIndex);
		}

		void ICollection.CopyTo (
			System.Array array, 
			int arrayIndex)
		{
			_data.CheckCopyTargetArray (array, arrayIndex);
			// Only the Count used slots are copied, never the spare capacity.
			System.Array.Copy (_data.Items, 0, array, arrayIndex, _data.Count);
		}

		public IEstateEnumerator GetEnumerator ()
		{
			// The enumerator reads the live Data, not a snapshot of the items.
			return new Enumerator (_data);
		}
 
		IEnumerator IEnumerable.GetEnumerator ()
		{
			return (IEnumerator)GetEnumerator ();
		}

		public int IndexOf (
			BEstate value)
		{
			int N = _data.Count;
			BEstate[] array = _data.Items;
			// Null is searched for by identity too, so the first null slot is found.
			if ((object)value == null) {
				for (int i = 0; i < N; i++) {
					if ((object)array[i] == null) return i;
				}
				return -1;
			}
			else {
				// This is a reference comparison. Two distinct BEstate objects that compare equal
				// are not matched.
				for (int i = 0; i < N; i++) 
					if ((object)value == array[i]) 
						return i;
				return -1;
			}
		}

		int IList.IndexOf (
			object value)
		{
			return IndexOf ((BEstate)value);
		}

		public virtual void Insert (
			int index, 
			BEstate value)
		{
			int N = _data.Count;
			if (index < 0) throw new BaseArgumentOutOfRangeException (Resources.ArgName_index, index, Resources.ArgValueMustBeNonNegative);
			// index may equal Count, which appends.
			if (index > N) throw new BaseArgumentOutOfRangeException (Resources.ArgName_index, index, Resources.Fmt_InsertOutOfRange);
			if (_data.IsUnique) 
				EnsureUniqueness (value);
			if (N == _data.Items.Length)
				_data.EnsureCapacity (N+1);
			if (index < N)  
				System.Array.Copy (_data.Items, index, _data.Items, index + 1, N - index);
			_data.Items[index] = value;
			_data.Count++;
		}

		void IList.Insert (int index, 
			object value)
		{
			Insert (index, (BEstate)value);
		}

		public static EstateList ReadOnly (
			EstateList collection)
		{
			if (collection ==null) throw new BaseArgumentNullException (Resources.ArgName_collection);
			// The wrapper shares this list's Data. Changes made through the original list show
			// through the wrapper.
			return new ReadOnlyList (collection._data);
		}

		public void Remove (
			BEstate value)
		{
			int i = IndexOf (value);
			if (i >= 0) RemoveAt (i);
		}

		void IList.Remove (
			object value)
		{
			Remove ((BEstate)value);
		}

		public virtual void RemoveAt (
			int index)
		{
			if (index < 0) throw new BaseArgumentOutOfRangeException (Resources.ArgName_index, index, Resources.ArgValueMustBeNonNegative);
			if (index >= _data.Count) throw new BaseArgumentOutOfRangeException (Resources.ArgName_index, index, Resources.ArgValueMustBeLessThanCount);
			// Count is decremented first, so N is the index of the last slot in use before the
			// call.
			int N = --_data.Count;
			BEstate[] array = _data.Items;
			if (index < N) 
				System.Array.Copy (array, index + 1, array, index, N - index);
			// The vacated last slot is nulled so it no longer holds a reference.
			array[N] = null;
		}

		public virtual void RemoveRange (
			int index, 
			int count)
		{
			if (index < 0) throw new BaseArgumentOutOfRangeException (Resources.ArgName_index, index, Resources.ArgValueMustBeNonNegative);
			if (count < 0) throw new BaseArgumentOutOfRangeException (Resources.ArgName_count, count, Resources.ArgValueMustBeNonNegative);
			if (index + count > _data.Count) throw new ArgumentException (Resources.ArgSizeNotFitArray);

			if (count == 0) return;
			
			// For example, with Count 5, index 1 and count 2: Count becomes 3, items 3..4 move to
			// slots 1..2, then slots 3..4 are cleared.
			_data.Count -= count;
			if (index < _data.Count) 
				System.Array.Copy (_data.Items, index + count, _data.Items, index, _data.Count - index);
			
			System.Array.Clear (_data.Items, _data.Count, count);
		}

		public virtual void Reverse ()
		{
			if (_data.Count > 1) 
				System.Array.Reverse (_data.Items, 0, _data.Count);
		}

		public virtual void Reverse (
			int index, 
			int count)
		{
			if (index < 0) throw new BaseArgumentOutOfRangeException (Resources.ArgName_index, index, Resources.ArgValueMustBeNonNegative);
			if (count < 0) throw new BaseArgumentOutOfRangeException (Resources.ArgName_count, count, Resources.ArgValueMustBeNonNegative);
			if (index + count > _data.Count) throw new ArgumentException (Resources.ArgSizeNotFitArray);
			// Zero or one item needs no reversing, so the call is skipped.
			if (count > 1 && _data.Count > 1)
				System.Array.Reverse (_data.Items, index, count);
		}

		public virtual void Sort ()
		{
			if (_data.Count > 1) 
				System.Array.Sort (_data.Items, 0, _data.Count);
		}

		public virtual void Sort (
			IComparer comparer)
		{
			if (_data.Count > 1) 
				System.Array.Sort (_data.Items, 0, _data.Count, comparer);
		}

		public virtual void Sort (
			int index, 
			int count, 
			IComparer comparer) 
		{
			if (index < 0) throw new BaseArgumentOutOfRangeException (Resources.ArgName_index, index, Resources.ArgValueMustBeNonNegative);
			if (count < 0) throw new BaseArgumentOutOfRangeException (Resources.ArgName_count, count, Resources.ArgValueMustBeNonNegative);
			if (index + count > _data.Count) throw new ArgumentException (Resources.ArgSizeNotFitArray);
			if (count > 1 && _data.Count > 1)
				System.Array.Sort (_data.Items, index, count, comparer);
		}

		public BEstate[] ToArray () 
		{
			BEstate[] array = new BEstate[_data.Count];
			System.Array.Copy (_data.Items, array, _data.Count);
			return array;
		}

		public virtual void TrimToSize ()
		{
			// On an empty list the array is reset to DefaultCapacity, not to length 0 (see
			// SetCapacity).
			_data.SetCapacity (_data.Count);
		}

		private void AddWithResize (
			BEstate[] array,
			int N)
		{
			// An empty source returns before the uniqueness scan and before any resizing.
			if (N == 0)
				return;
			if (_data.IsUnique) {
				// Checks only the first N slots of the source array, each against the current
				// contents and against the slots before it.
				for (int i = 0; i < N; i++) {
					EnsureUniqueness (array[i]);
					for (int j = 0; j < i; j++)
						if ((object)array[i] == array[j])
							throw new NotSupportedException (Resources.OpNotAllowedWithUniqueKeys);
				}
			}
			// One resize covers the whole batch. For example, with Count 10, capacity 16 and N 40,
			// EnsureCapacity gets 50, and doubling would give only 32, so 50 is used.
			if (_data.Count + N > _data.Items.Length)
				_data.EnsureCapacity (_data.Count + N);
			System.Array.Copy (array, 0, _data.Items, _data.Count, N);
			_data.Count += N;
		}

		private void EnsureUniqueness ()
		{
		BEstate[] array = _data.Items;
			// Each item is checked against the first match IndexOf finds. For [a, b, a], i = 2
			// finds a at 0 < 2 and throws. Index 0 cannot have an earlier match, so the loop stops
			// at 1.
			for (int i = _data.Count-1; i > 0; i--)
				if (IndexOf (array[i]) < i)
					throw new InvalidOperationException (Resources.CommonErr_ElementsNotUnique);
		}

		private void EnsureUniqueness (
			BEstate value)
		{
			if (IndexOf (value) >= 0)
				throw new NotSupportedException (Resources.OpNotAllowedWithUniqueKeys);
		}

		private void EnsureUniqueness (BEstate value, int index)
		{
			int i = IndexOf (value);
			if (i >= 0 && i != index)
				throw new NotSupportedException (Resources.OpNotAllowedWithUniqueKeys);
		}

		/// <summary>
		/// This holds all mutable state, so it can be shared between a list, its enumerators and
		/// read-only wrappers.
		/// </summary>
		[Serializable]
		[NotObfuscateAttribute]
		private sealed class Data
		{
			[NotObfuscateAttribute]
			public const int DefaultCapacity = 16;

			[NotObfuscateAttribute]
			public BEstate[] Items;
			
			[NotObfuscateAttribute]
			public int Count;
			
			[NotObfuscateAttribute]
			public bool IsUnique;

			public Data ()
			{
			}

			public void CheckCopyTargetArray (
				System.Array array, 
				int arrayIndex)
			{
				if (array == null) throw new BaseArgumentNullException (Resources.ArgName_array);
				if (array.Rank > 1) throw new ArgumentException (Resources.Fmt_RankMultiDimNotSupported, Resources.ArgName_array);
				// An empty list may copy into an empty array at index 0. Without this return, the
				// arrayIndex >= Length check below would throw.
				if (arrayIndex == 0 && Count == 0) {
					return;
				}
				if (arrayIndex < 0) throw new BaseArgumentOutOfRangeException (Resources.ArgName_arrayIndex, arrayIndex, Resources.ArgValueMustBeNonNegative);
				if (arrayIndex >= array.Length) throw new ArgumentException (Resources.ParamrOutOfArrayBound, Resources.ArgName_arrayIndex);
				if (Count > array.Length - arrayIndex) throw new ArgumentException (Resources.ArgSizeNotFitArray, Resources.ArgName_array);
			}

			public void EnsureCapacity (int min)
			{
				// Doubling, or DefaultCapacity from an empty array, is raised to min when that is
				// larger. For example, length 16 with min 17 gives 32.
				int N = Items.Length == 0 ? DefaultCapacity : Items.Length * 2;
				if (N < min) N = min;
				SetCapacity (N);
			}

			public void SetCapacity (int value)
			{
				if (value == Items.Length) return;
	            // A request for 0 allocates DefaultCapacity slots instead of an empty array.
	            if (value == 0) {
					Items = new BEstate[DefaultCapacity];
					return;
	            }
				BEstate[] array = new BEstate[value];
				// Only the Count used slots are copied; callers never ask for less than Count.
				System.Array.Copy (Items, array, Count);
				Items = array;
		    }
		}

		[Serializable]
		private sealed class Enumerator: IEstateEnumerator, IEnumerator
		{
			readonly Data _data;
			int _count;
			int _index;

			internal Enumerator (
				Data d)
			{
				_data = d;
				// This snapshot of Count is what MoveNext checks for changes made during
				// enumeration.
				_count = d.Count;
				_index = -1;
			}

			public BEstate Current {
				get {
					// This is checked against the live Count. Before the first MoveNext, after the
					// end, or after items are removed, reading Current throws.
					if (_index < 0 || _index >= _data.Count)
						throw new InvalidOperationException (Resources.OpNotAllowedWhenPositionedBeforeOrAfterCollection);
					return _data.Items[_index];
				}
			}

			object IEnumerator.Current {
				get {return Current;}
			}

			public bool MoveNext ()
			{
				// An Add or Remove between steps changes Count and makes the next MoveNext throw.
				if (_count != _data.Count)
					throw new InvalidOperationException (Resources.OpNotAllowedWhenCollectionChangedDuringEnumeration);
				return ++_index < _count;
			}

			public void Reset ()
			{
				_count = _data.Count;
				_index = -1;
			}
		}

		/// <summary>
		/// Each overridden member that changes the list throws. The reads come from the base class
		/// on the shared Data.
		/// </summary>
		private sealed class ReadOnlyList: EstateList
		{
			public ReadOnlyList (
				Data d) 
				: base (d)
			{
			}

			public override int Capacity {
				get {return base.Capacity;}
				set {throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);}
			}

			public override bool IsFixedSize {
				get {return true;}
			}

			public override bool IsReadOnly {
				get {return true;}
			}

			public override bool IsUnique {
				get {return base.IsUnique;}
				set {throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);}
			}

			public override BEstate this[int index] {
				get {return base[index];}
				set {throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);}
			}

			public override int Add (BEstate value)
			{
				throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);
			}

			public override void AddRange (EstateList collection)
			{
				throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);
			}

			public override void AddRange (BEstate[] array)
			{
				throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);
			}

			public override void Clear ()
			{
				throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);
			}

			public override object Clone ()
			{
				// The base Clone makes an independent copy. Wrapping that copy keeps the clone
				// read-only, and it does not follow the source.
				return new ReadOnlyList (((EstateList)base.Clone())._data);
			}

			public override void Insert (int index, BEstate value)
			{
				throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);
			}

			public override void RemoveAt (int index)
			{
				throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);
			}

			public override void RemoveRange (int index, int count)
			{
				throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);
			}

			public override void Reverse ()
			{
				throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);
			}

			public override void Reverse (int index, int count)
			{
				throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);
			}

			public override void Sort ()
			{
				throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);
			}

			public override void Sort (IComparer comparer)
			{
				throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);
			}

			public override void Sort (int index, int count, IComparer comparer)
			{
				throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);
			}

			public override void TrimToSize ()
			{
				throw new NotSupportedException (Resources.CommonErr_ReadOnlyCollectionModification);
			}
		}
	}
}
