/*
 * Keeps Guid values in an array plus a live count, and can optionally reject duplicate values. All
 * state sits in one nested Data object, and that object is shared by the list, its enumerators and
 * any read-only view made by ReadOnly, so changes made through the list show up in the others at
 * once. A write checks bounds first, then uniqueness when that mode is on. Only after both checks
 * does it grow the array (by doubling, or straight to the size needed) and copy elements into
 * place. The non-generic IList members unbox to Guid and forward to the typed members, and the
 * read-only subclass overrides the mutating members to throw.
 */
using System;
using System.Collections;
using System.Diagnostics.CodeAnalysis;


namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// Slots at or past Count are kept at default: removals and Clear reset them, and Resize copies
	/// only the first Count items.
	/// </summary>
	[Serializable]
	public class GuidCollList : IGuidList, ICloneable, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable
	{
		#region Serialized
		//attributes
		[NineRays.Obfuscator.NotObfuscate]
		private readonly Data _data;
		//operations
		private GuidCollList(Data data) => _data = data;
		#endregion //Serialized



		#region LifeTime
		public GuidCollList()
		{
			_data = new Data();
			_data.Items = new Guid[Data.DefaultCapacity];
		}

		public GuidCollList(Int32 capacity)
		{
			// A capacity of 0 is accepted and gives an empty array; the first Add then grows it to
			// DefaultCapacity through Grow.
			if (capacity < 0)
				throw new
					ArgumentOutOfRangeException(A.UA.L(41131),
					                            capacity,
					                            A.UA.L(40641)
					                            );
			_data = new Data();
			_data.Items = new Guid[capacity];
		}

		public GuidCollList(GuidCollList collection)
		{
			if (collection == null)
				throw new
					ArgumentNullException(A.UA.L(35415));
			_data = new Data();
			// The copy starts at exact capacity with IsUnique off, so duplicates in the source are
			// accepted and the unique mode is not inherited.
			_data.Items = new Guid[collection.Count];
			this.AddItems(collection._data.Items,
				          collection.Count);
		}

		public GuidCollList(Guid[] array)
		{
			if (array == null)
				throw new
					ArgumentNullException(A.UA.L(40765));
			_data = new Data();
			_data.Items = new Guid[array.Length];
			this.AddItems(array,
				          array.Length);
		}
		#endregion //LifeTime


		#region Access
		public virtual Int32 Capacity
		{
			get { return _data.Items.Length; }
			set
			{
				// Shrinking below Count would drop elements. A value of 0 (possible only when
				// empty) makes Resize allocate DefaultCapacity slots, so the getter then reports
				// 16.
				if (value < _data.Count)
					throw new
						ArgumentOutOfRangeException(A.UA.L(40559),
													value,
													A.UA.L(40576)
						);
				_data.Resize(value);
			}
		}

		public Int32 Count => _data.Count;

		public virtual Boolean IsFixedSize => false;

		public virtual Boolean IsReadOnly => false;

		public Boolean IsSynchronized => false;

		public virtual Boolean IsUnique
		{
			get { return _data.IsUnique; }
			set
			{
				if (value == _data.IsUnique) return;
				// Existing contents are validated before the flag changes, so a list holding
				// duplicates stays non-unique after the exception.
				if (value) this.EnsureAllUnique();
				_data.IsUnique = value;
			}
		}

		public virtual Guid this[Int32 index]
		{
			get
			{
				if (index < 0)
					throw new
						ArgumentOutOfRangeException(A.UA.L(9338),
													index,
													A.UA.L(40641)
						);
				if (index >= _data.Count)
					throw new
						ArgumentOutOfRangeException(A.UA.L(9338),
													index,
													A.UA.L(40698)
						);
				return _data.Items[index];
			}
			set
			{
				if (index < 0)
					throw new
						ArgumentOutOfRangeException(A.UA.L(9338),
													index,
													A.UA.L(40641)
						);
				if (index >= _data.Count)
					throw new
						ArgumentOutOfRangeException(A.UA.L(9338),
													index,
													A.UA.L(40698)
						);
				// Passing the index lets a slot be rewritten with the value it already holds; the
				// same Guid at any other slot throws.
				if (_data.IsUnique) EnsureUnique(value,
									             index);
				_data.Items[index] = value;
			}
		}

		Object IList.this[Int32 index]
		{
			get { return this[index]; }
			// Unboxing throws for null or for any object that is not a boxed Guid.
			set { this[index] = (Guid)value; }
		}

		/// <summary>
		/// The shared Data is the lock object, so a list and its read-only view lock on the same
		/// instance.
		/// </summary>
		public Object SyncRoot => _data;
		#endregion //Access


		#region Operation
		public virtual Int32 Add(Guid value)
		{
			// Uniqueness is checked before anything changes, so a rejected value leaves the list
			// untouched.
			if (_data.IsUnique) EnsureUnique(value);
			var index = _data.Count;
			if (index == _data.Items.Length)
				_data.Grow(index + 1);
			_data.Items[index] = value;
			// Post-increment returns the slot just filled: with Count 3, the value goes to slot 3,
			// 3 is returned, and Count becomes 4.
			return _data.Count++;
		}

		Int32 IList.Add(Object value) => Add((Guid)value);

		public virtual void AddRange(GuidCollList collection)
		{
			if (collection == null)
				throw new
					ArgumentNullException(A.UA.L(35415));
			this.AddItems(collection._data.Items,
				          collection.Count);
		}

		public virtual void AddRange(Guid[] array)
		{
			if (array == null)
				throw new
					ArgumentNullException(A.UA.L(40765));
			this.AddItems(array,
				          array.Length);
		}

		/// <summary>
		/// Only the first Count items are searched, and they must already be sorted by the same
		/// comparer. A null comparer falls back to Guid's own comparison. A miss returns the
		/// bitwise complement of the insertion point.
		/// </summary>
		public Int32 BinarySearch(Guid value,
		                          IComparer comparer) =>
			Array.BinarySearch(_data.Items,
							   0,
							   _data.Count,
							   value,
							   comparer);

		public Int32 BinarySearch(Int32 index,
								  Int32 count,
								  Guid value,
								  IComparer comparer)
		{
			if (index < 0)
				throw new
					ArgumentOutOfRangeException(A.UA.L(9338),
												index,
												A.UA.L(40641)
					);
			if (count < 0)
				throw new
					ArgumentOutOfRangeException(A.UA.L(40835),
												count,
												A.UA.L(40641)
					);
			// With Count 5, index 3 and count 3, the range ends at 6, so it throws.
			if (index + count > _data.Count)
				throw new
					ArgumentException(A.UA.L(40846));
			return Array.BinarySearch(_data.Items,
									  index,
									  count,
									  value,
									  comparer);
		}

		public virtual void Clear()
		{
			if (_data.Count == 0) return;
			// Only the used range needs clearing, because slots past Count are already default.
			// Capacity is kept.
			Array.Clear(_data.Items,
						0,
						_data.Count);
			_data.Count = 0;
		}

		public virtual Object Clone()
		{
			// The new list gets exactly Count slots; the Guid values are copied, not shared.
			GuidCollList clone = new(_data.Count);
			Array.Copy(_data.Items,
					   0,
					   clone._data.Items,
					   0,
					   _data.Count);
			clone._data.Count = _data.Count;
			clone._data.IsUnique = _data.IsUnique;
			return clone;
		}

		public Boolean Contains(Guid value) => IndexOf(value) >= 0;

		Boolean IList.Contains(Object value) => Contains((Guid)value);

		public void CopyTo(Guid[] array) =>
			((ICollection)this).CopyTo(array,
									   0);

		public void CopyTo(Guid[] array,
						   Int32 arrayIndex) =>
			((ICollection)this).CopyTo(array,
									   arrayIndex);

		/// <summary>
		/// Every argument check runs before any element is copied. Array.Copy still throws if the
		/// target's element type cannot hold Guid.
		/// </summary>
		void ICollection.CopyTo(Array array,
								Int32 arrayIndex)
		{
			_data.ValidateCopyTarget(array,
					                 arrayIndex);
			Array.Copy(_data.Items,
					   0,
					   array,
					   arrayIndex,
					   _data.Count);
		}

		public IGuidEnumerator GetEnumerator() => new Enumerator(_data);

		/// <summary>
		/// The cast works because Enumerator also implements IEnumerator.
		/// </summary>
		IEnumerator IEnumerable.GetEnumerator() => (IEnumerator)GetEnumerator();

		/// <summary>
		/// A linear scan using Guid.Equals that returns the first match. Each uniqueness check goes
		/// through it, so adding in unique mode costs O(Count) per value.
		/// </summary>
		public Int32 IndexOf(Guid value)
		{
			var count = _data.Count;
			var items = _data.Items;
			for (Int32 i = 0; i < count; ++i)
				if (value.Equals(items[i])) return i;
			return -1;
		}

		Int32 IList.IndexOf(Object value) => IndexOf((Guid)value);

		public virtual void Insert(Int32 index,
								   Guid value)
		{
			var count = _data.Count;
			if (index < 0)
				throw new
					ArgumentOutOfRangeException(A.UA.L(9338),
												index,
												A.UA.L(40641)
					);
			// index equal to count is allowed and appends at the end.
			if (index > count)
				throw new
					ArgumentOutOfRangeException(A.UA.L(9338),
												index,
												A.UA.L(40776)
					);
			// The check runs before growing or shifting, so a duplicate leaves the list unchanged.
			if (_data.IsUnique) EnsureUnique(value);
			if (count == _data.Items.Length)
				_data.Grow(count + 1);
			// Example: with Count 4, inserting at 1 moves slots 1..3 to 2..4 (count - index = 3
			// items), then writes slot 1.
			if (index < count)
				Array.Copy(_data.Items,
						   index,
						   _data.Items,
						   index + 1,
						   count - index);
			_data.Items[index] = value;
			_data.Count++;
		}

		void IList.Insert(Int32 index,
						  Object value) =>
			Insert(index,
				   (Guid)value);

		public static GuidCollList ReadOnly(GuidCollList collection)
		{
			if (collection == null)
				throw new
					ArgumentNullException(A.UA.L(35415));
			// The view shares Data rather than copying it, so later changes to the source list are
			// visible through it.
			return new ReadOnlyGuidCollList(collection._data);
		}

		/// <summary>
		/// Removes only the first occurrence; a missing value is ignored. On a read-only view this
		/// throws only when the value is found, because RemoveAt throws.
		/// </summary>
		public void Remove(Guid value)
		{
			var index = IndexOf(value);
			if (index >= 0) RemoveAt(index);
		}

		void IList.Remove(Object value) => Remove((Guid)value);

		public virtual void RemoveAt(Int32 index)
		{
			if (index < 0)
				throw new
					ArgumentOutOfRangeException(A.UA.L(9338),
												index,
												A.UA.L(40641)
					);
			if (index >= _data.Count)
				throw new
					ArgumentOutOfRangeException(A.UA.L(9338),
												index,
												A.UA.L(40698)
					);
			// Decrementing first makes count the index of the old last element. The tail shifts
			// left over index, and the freed last slot is reset.
			var count = --_data.Count;
			var items = _data.Items;
			if (index < count)
				Array.Copy(items,
						   index + 1,
						   items,
						   index,
						   count - index);
			items[count] = default;
		}

		public virtual void RemoveRange(Int32 index,
									    Int32 count)
		{
			if (index < 0)
				throw new
					ArgumentOutOfRangeException(A.UA.L(9338),
												index,
												A.UA.L(40641)
					);
			if (count < 0)
				throw new
					ArgumentOutOfRangeException(A.UA.L(40835),
												count,
												A.UA.L(40641)
					);
			if (index + count > _data.Count)
				throw new
					ArgumentException(A.UA.L(40846));
			if (count == 0) return;

			// Example: with Count 10, index 2 and count 3, Count becomes 7. Slots 5..9 move to
			// 2..6 (7 - 2 = 5 items), and slots 7..9 are cleared.
			_data.Count -= count;
			if (index < _data.Count)
				Array.Copy(_data.Items,
						   index + count,
						   _data.Items,
						   index,
						   _data.Count - index);
			Array.Clear(_data.Items,
						_data.Count,
						count);
		}

		public virtual void Reverse()
		{
			if (_data.Count > 1)
				Array.Reverse(_data.Items,
							  0,
							  _data.Count);
		}

		public virtual void Reverse(Int32 index,
									Int32 count)
		{
			if (index < 0)
				throw new
					ArgumentOutOfRangeException(A.UA.L(9338),
												index,
												A.UA.L(40641)
					);
			if (count < 0)
				throw new
					ArgumentOutOfRangeException(A.UA.L(40835),
												count,
												A.UA.L(40641)
					);
			if (index + count > _data.Count)
				throw new
					ArgumentException(A.UA.L(40846));
			// Ranges of fewer than two items cannot change order, so they are skipped.
			if (count > 1 && _data.Count > 1)
				Array.Reverse(_data.Items,
							  index,
							  count);
		}

		public virtual void Sort()
		{
			// Without a comparer, Array.Sort orders by Guid's CompareTo. Reordering keeps the
			// unique mode valid.
			if (_data.Count > 1)
				Array.Sort(_data.Items,
						   0,
						   _data.Count);
		}

		public virtual void Sort(IComparer comparer)
		{
			if (_data.Count > 1)
				Array.Sort(_data.Items,
						   0,
						   _data.Count,
						   comparer);
		}

		public virtual void Sort(Int32 index,
								 Int32 count,
								 IComparer comparer)
		{
			if (index < 0)
				throw new
					ArgumentOutOfRangeException(A.UA.L(9338),
												index,
												A.UA.L(40641)
					);
			if (count < 0)
				throw new
					ArgumentOutOfRangeException(A.UA.L(40835),
												count,
												A.UA.L(40641)
					);
			if (index + count > _data.Count)
				throw new
					ArgumentException(A.UA.L(40846));
			if (count > 1 && _data.Count > 1)
				Array.Sort(_data.Items,
						   index,
						   count,
						   comparer);
		}

		public Guid[] ToArray()
		{
			var result = new Guid[_data.Count];
			Array.Copy(_data.Items,
					   result,
					   _data.Count);
			return result;
		}

		/// <summary>
		/// On an empty list, Resize(0) leaves DefaultCapacity slots rather than zero.
		/// </summary>
		public virtual void TrimToSize() => _data.Resize(_data.Count);
		#endregion //Operation


		#region Tools
		/// <summary>
		/// The count is passed separately so a source list's spare slots are not copied. All
		/// uniqueness checks finish before growing or copying, so a duplicate leaves the list
		/// unchanged. The inner loop catches duplicates inside the incoming batch, which are not in
		/// the list yet.
		/// </summary>
		private void AddItems(Guid[] items,
				              Int32 count)
		{
			if (count == 0) return;
			if (_data.IsUnique)
				for (Int32 i = 0; i < count; ++i)
				{
					EnsureUnique(items[i]);
					for (Int32 j = 0; j < i; ++j)
						if (items[i].Equals(items[j]))
							throw new
								NotSupportedException(A.UA.L(41024));
				}
			if (_data.Count + count > _data.Items.Length)
				_data.Grow(_data.Count + count);
			Array.Copy(items,
					   0,
					   _data.Items,
					   _data.Count,
					   count);
			_data.Count += count;
		}

		private void EnsureAllUnique()
		{
			var items = _data.Items;
			// Walks from the last index down to 1. IndexOf returns the first match, so a smaller
			// index means an equal item sits earlier. For [A, B, A], i = 2 finds A at 0 and
			// throws. Index 0 has nothing before it to compare with.
			for (Int32 i = _data.Count; --i > 0;)
			{
				if (IndexOf(items[i]) < i)
					throw new
						InvalidOperationException(A.UA.L(40933));
			}
		}

		private void EnsureUnique(Guid value)
		{
			if (IndexOf(value) >= 0)
				throw new
					NotSupportedException(A.UA.L(41024));
		}

		/// <summary>
		/// The position check permits the value only at the slot being written, as used by the
		/// indexer setter.
		/// </summary>
		private void EnsureUnique(Guid value,
					              Int32 position)
		{
			var index = IndexOf(value);
			if (index >= 0)
				if (index != position)
					throw new
						NotSupportedException(A.UA.L(41024));
		}
		#endregion //Tools


		#region Data
		/// <summary>
		/// Holds the whole list state, so everything that shares this instance sees the same items,
		/// count and mode.
		/// </summary>
		[Serializable]
		[NineRays.Obfuscator.NotObfuscate]
		private sealed class Data
		{
			#region Important ones
			[NineRays.Obfuscator.NotObfuscate]
			public Guid[] Items;
			[NineRays.Obfuscator.NotObfuscate]
			public Int32 Count;
			[NineRays.Obfuscator.NotObfuscate]
			public Boolean IsUnique;
			#endregion //Important ones


			#region Other
			[NineRays.Obfuscator.NotObfuscate]
			public const Int32 DefaultCapacity = 16;
			#endregion //Other


			#region Operation
			public void ValidateCopyTarget(Array array,
						                   Int32 arrayIndex)
			{
				if (array == null)
					throw new
						ArgumentNullException(A.UA.L(40765));
				if (array.Rank > 1)
					throw new
						ArgumentException(A.UA.L(127872),
										  A.UA.L(40765));
				// Lets an empty list copy to index 0 of an empty array, which the arrayIndex >=
				// array.Length check below would otherwise reject.
				if (arrayIndex == 0 && Count == 0)
					return;
				if (arrayIndex < 0)
					throw new
						ArgumentOutOfRangeException(A.UA.L(127945),
													arrayIndex,
													A.UA.L(40641)
						);
				if (arrayIndex >= array.Length)
					throw new
						ArgumentException(A.UA.L(127966),
										  A.UA.L(127945));
				// Example: with Count 3, array length 5 and arrayIndex 3, only 2 slots remain, so
				// it throws.
				if (Count > array.Length - arrayIndex)
					throw new
						ArgumentException(A.UA.L(128047),
										  A.UA.L(40765));
			}

			public void Grow(Int32 minimum)
			{
				// Doubling keeps growth amortised: 16 slots become 32 when a 17th item is added. A
				// larger minimum wins over doubling.
				Int32 capacity = Items.Length == 0 ? DefaultCapacity : Items.Length * 2;
				if (capacity < minimum) capacity = minimum;
				this.Resize(capacity);
			}

			public void Resize(Int32 capacity)
			{
				if (capacity == Items.Length) return;
				// A request for zero allocates DefaultCapacity slots instead of an empty array.
				if (capacity == 0)
				{
					Items = new Guid[DefaultCapacity];
					return;
				}
				var items = new Guid[capacity];
				// Only the first Count items are copied, since the rest are default anyway.
				Array.Copy(Items,
						   items,
						   Count);
				Items = items;
			}
			#endregion //Operation
		}
		#endregion //Data



		#region Conform.T
		/// <summary>
		/// Records Count at creation and makes MoveNext throw once Count differs, which catches
		/// adds and removes. Indexer writes keep Count unchanged and pass unnoticed.
		/// </summary>
		[Serializable]
		private sealed class Enumerator : IGuidEnumerator, System.Collections.IEnumerator
		{
			#region Data
			private readonly Data _data;
			private		     Int32 _count;
			private		     Int32 _index;
			#endregion //Data


			internal Enumerator(Data data)
			{
				_data = data;
				_count = data.Count;
				_index = -1;
			}

			public Guid Current
			{
				get
				{
					// The bound uses the live Count, so Current throws before the first MoveNext,
					// after the end, or once removals pass the position.
					if (_index < 0 || _index >= _data.Count)
						throw new
							InvalidOperationException(A.UA.L(128154));
					return _data.Items[_index];
				}
			}

			Object IEnumerator.Current => Current;

			public Boolean MoveNext()
			{
				if (_count != _data.Count)
					throw new
						InvalidOperationException(A.UA.L(128239));
				// After the end, _index stays past _count, so further calls keep returning false.
				return ++_index < _count;
			}

			public void Reset()
			{
				// Takes the current Count again, so enumeration can restart after the list
				// changed.
				_count = _data.Count;
				_index = -1;
			}
		}

		/// <summary>
		/// A view over another list's Data in which the members that change items, order, capacity
		/// or mode throw.
		/// </summary>
		private sealed class ReadOnlyGuidCollList : GuidCollList
		{
			#region Operation
			public ReadOnlyGuidCollList(Data data) : base(data)
			{
			}
			#endregion //Operation


			#region Access
			public override Int32 Capacity
			{
				get { return base.Capacity; }
				set { throw new NotSupportedException(A.UA.L(128346)); }
			}

			public override Boolean IsFixedSize => true;

			public override Boolean IsReadOnly => true;

			public override Boolean IsUnique
			{
				get { return base.IsUnique; }
				set { throw new NotSupportedException(A.UA.L(128346)); }
			}

			public override Guid this[Int32 index]
			{
				get { return base[index]; }
				set { throw new NotSupportedException(A.UA.L(128346)); }
			}
			#endregion //Access


			#region Operation
			public override Int32 Add(Guid value) => throw
				new NotSupportedException(A.UA.L(128346));

			public override void AddRange(GuidCollList collection) => throw
				new NotSupportedException(A.UA.L(128346));

			public override void AddRange(Guid[] array) => throw
				new NotSupportedException(A.UA.L(128346));

			public override void Clear() => throw
				new NotSupportedException(A.UA.L(128346));

			/// <summary>
			/// Copies the shared Data and wraps the copy, giving a read-only snapshot that no
			/// longer follows the source list.
			/// </summary>
			public override Object Clone() => new ReadOnlyGuidCollList(((GuidCollList)base.Clone())._data);

			public override void Insert(Int32 index,
										Guid value) => throw
				new NotSupportedException(A.UA.L(128346));

			public override void RemoveAt(Int32 index) => throw
				new NotSupportedException(A.UA.L(128346));

			public override void RemoveRange(Int32 index,
											 Int32 count) => throw
				new NotSupportedException(A.UA.L(128346));

			public override void Reverse() => throw
				new NotSupportedException(A.UA.L(128346));

			public override void Reverse(Int32 index,
										 Int32 count) => throw
				new NotSupportedException(A.UA.L(128346));

			public override void Sort() => throw
				new NotSupportedException(A.UA.L(128346));

			public override void Sort(IComparer comparer) => throw
				new NotSupportedException(A.UA.L(128346));

			public override void Sort(Int32 index,
									  Int32 count,
									  IComparer comparer) => throw
				new NotSupportedException(A.UA.L(128346));

			public override void TrimToSize() => throw
				new NotSupportedException(A.UA.L(128346));
			#endregion //Operation
		}
		#endregion //Conform.T
	}
}
