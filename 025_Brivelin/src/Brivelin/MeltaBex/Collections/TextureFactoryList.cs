/*
 * Keeps a growable, array-backed list of ITextureFactory references, with an optional rule that no
 * reference may appear twice. All state lives in one nested Data holder: the array, the used count
 * and the uniqueness flag. The list, its enumerators and the wrapper returned by ReadOnly all
 * point at that same holder, so a change made through the list is seen by each of them. Searches
 * and uniqueness checks compare references, not Equals. Growth goes through Data.EnsureCapacity,
 * shifting is done with Array.Copy, and slots at or past Count are kept null. The typed and IList
 * entry points both funnel into the same virtual methods, and the read-only subclass overrides
 * those to throw.
 */
namespace Brivelin.MeltaBex.Collections {
	using Brivelin.MeltaBex.Collections;
	using Brivelin.MeltaBex.Public;
	using Brivelin.PrilaZo;
	using System;
	using System.Collections;
	using System.Security.Permissions;

	/// <summary>
	/// Marked serializable together with Data, so a serialized list carries its array, its count
	/// and its uniqueness flag.
	/// </summary>
	[System.Serializable()]
	public class TextureFactoryList : ITextureFactoryList, IList, ICloneable {
		/// <summary>
		/// Readonly, so a wrapper built over this holder stays in sync even after growth, because
		/// growth replaces Items inside the holder and never replaces the holder itself.
		/// </summary>
		[NineRays.Obfuscator.NotObfuscateAttribute()]
		private readonly Data _data;

		/// <summary>
		/// Shares the given holder without copying it; ReadOnlyTextureFactoryList wrappers depend on this.
		/// </summary>
		private TextureFactoryList(Data data) {
			this._data = data;
		}

		/// <summary>
		/// Starts with 16 empty slots.
		/// </summary>
		public TextureFactoryList() {
			this._data = new Data();
			this._data.Items = new ITextureFactory[Data.DefaultCapacity];
	    }

	    /// <summary>
	    /// A capacity of zero is allowed and gives an empty array. The first Add then grows it to
	    /// 16 through EnsureCapacity.
	    /// </summary>
	    public TextureFactoryList(int capacity) {
	        if (capacity < 0) {
				throw new BaseArgumentOutOfRangeException(A.LN.L(244386), capacity, A.LN.L(243907));
	        }

			this._data = new Data();
			this._data.Items = new ITextureFactory[capacity];
	    }
	
	    /// <summary>
	    /// The new holder is sized exactly to the source's Count and starts with IsUnique false. So
	    /// no duplicate check runs here, and the copy is not unique even when the source is.
	    /// </summary>
	    public TextureFactoryList(TextureFactoryList collection) {
	        if (collection == null) {
				throw new BaseArgumentNullException(A.LN.L(243875));
	        }

			this._data = new Data();
			this._data.Items = new ITextureFactory[collection.Count];
	        this.AddRange(collection._data.Items, collection.Count);
	    }
	
	    /// <summary>
	    /// Copies the references as given. Nulls and duplicates are kept because IsUnique starts
	    /// false.
	    /// </summary>
	    public TextureFactoryList(ITextureFactory[] array) {
	        if (array == null) {
				throw new BaseArgumentNullException(A.LN.L(243896));
	        }

			this._data = new Data();
			this._data.Items = new ITextureFactory[array.Length];
	        this.AddRange(array, array.Length);
	    }
	
	    /// <summary>
	    /// The setter rejects values below Count. Setting the current length does nothing, and
	    /// setting 0 on an empty list gives 16 slots, not zero (see SetCapacity).
	    /// </summary>
	    public virtual int Capacity {
	        get {
	            return this._data.Items.Length;
	        }

	        set {
		        if (value < this._data.Count) {
					throw new BaseArgumentOutOfRangeException(A.LN.L(243353), value, A.LN.L(243370));
		        }

				this._data.SetCapacity(value);
	        }
	    }
	
	    public Int32 Count {
	        get {
	            return this._data.Count;
	        }
	    }
	
	    /// <summary>
	    /// IsFixedSize and IsReadOnly are false here; only the read-only subclass overrides them to
	    /// true.
	    /// </summary>
	    public virtual bool IsFixedSize {
	        get {
	            return false;
	        }
	    }
	
	    public virtual bool IsReadOnly {
	        get {
	            return false;
	        }
	    }
	
	    /// <summary>
	    /// No internal locking is done; callers that share the list across threads must lock
	    /// SyncRoot themselves.
	    /// </summary>
	    public bool IsSynchronized {
	        get {
	            return false;
	        }
	    }
	
	    /// <summary>
	    /// Turning the rule on first scans the existing items. If a duplicate is found,
	    /// InvalidOperationException is thrown and the flag stays false. Turning it off never
	    /// checks anything.
	    /// </summary>
	    public virtual bool IsUnique {
	        get {
	            return this._data.IsUnique;
	        }
	
			set {
				if (value == this._data.IsUnique) {
					return;
				}

				if (value) {
					this.VerifyUnique();
				}

				this._data.IsUnique = value;
			}
	    }
	
	    /// <summary>
	    /// Only indexes 0 to Count-1 are reachable; spare capacity slots past Count are never
	    /// exposed.
	    /// </summary>
	    public virtual ITextureFactory this[Int32 index] {
	        get {
		        if (index < 0) {
					throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(249715));
		        }

		        if (index >= this._data.Count) {
					throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(249836));
		        }

				return this._data.Items[index];
	        }
	
	        set {
		        if (index < 0) {
					throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(249968));
		        }

		        if (index >= this._data.Count) {
					throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(250089));
		        }

				// VerifyUnique lets a reference be stored back into the slot it already holds, but
				// rejects a reference that sits at any other index.
				if (this._data.IsUnique) {
					this.VerifyUnique(value, index);
				}

				this._data.Items[index] = value;
	        }
	    }
	
		/// <summary>
		/// The cast throws InvalidCastException for any non-null object that is not an
		/// ITextureFactory. A null value passes the cast.
		/// </summary>
		Object IList.this[Int32 index] {
			get {
				return this[index];
			}

			set {
				this[index] = (ITextureFactory)value;
			}
		}

	    /// <summary>
	    /// Returns the shared holder, so locking the list or any read-only wrapper of it takes the
	    /// same lock.
	    /// </summary>
	    public object SyncRoot {
	        get {
	            return this._data;
	        }
	    }
	
	    /// <summary>
	    /// The uniqueness check runs before anything changes. The return value is the new item's
	    /// index. For example, with Count 16 and capacity 16, the array grows to 32, the item goes
	    /// into slot 16, 16 is returned and Count becomes 17.
	    /// </summary>
	    public virtual Int32 Add(ITextureFactory value) {
	        if (this._data.IsUnique) {
				this.VerifyUnique(value);
	        }

			Int32 index = this._data.Count;
			if (index == this._data.Items.Length) {
				this._data.EnsureCapacity(index + 1);
			}

			this._data.Items[index] = value;
			return this._data.Count++;
	    }
	
		Int32 IList.Add(Object value) {
			return this.Add((ITextureFactory)value);
		}

	    /// <summary>
	    /// Reads only the used prefix of the other list's array, never its spare slots.
	    /// </summary>
	    public virtual void AddRange(TextureFactoryList collection) {
	        if (collection == null) {
				throw new BaseArgumentNullException(A.LN.L(243875));
	        }

	        this.AddRange(collection._data.Items, collection.Count);
	    }
	
	    public virtual void AddRange(ITextureFactory[] array) {
	        if (array == null) {
				throw new BaseArgumentNullException(A.LN.L(243896));
	        }

	        this.AddRange(array, array.Length);
	    }
	
	    /// <summary>
	    /// Searches only the first Count slots and relies on them already being sorted by the same
	    /// comparer. As with Array.BinarySearch, a miss returns the bitwise complement of the
	    /// insertion point.
	    /// </summary>
	    public Int32 BinarySearch(ITextureFactory value, IComparer comparer) {
	        return Array.BinarySearch(this._data.Items, 0, this._data.Count, value, comparer);
	    }
	
	    /// <summary>
	    /// The range must lie within Count. For example, with Count 5, index 3 and count 3 fail
	    /// because 3+3 is greater than 5.
	    /// </summary>
	    public Int32 BinarySearch(Int32 index, Int32 count, ITextureFactory value, IComparer comparer) {
		    if (index < 0) {
				throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
		    }

		    if (count < 0) {
				throw new BaseArgumentOutOfRangeException(A.LN.L(243964), count, A.LN.L(243907));
		    }

		    if (index + count > this._data.Count) {
				throw new ArgumentException(A.LN.L(243975));
		    }

	        return Array.BinarySearch(this._data.Items, index, count, value, comparer);
	    }
	
	    /// <summary>
	    /// Nulls only the used slots and keeps the capacity.
	    /// </summary>
	    public virtual void Clear() {
		    Int32 count = this._data.Count;
		    if (count == 0) {
				return;
		    }

	        Array.Clear(this._data.Items, 0, count);
	        this._data.Count = 0;
	    }
	
	    /// <summary>
	    /// Makes a shallow copy sized to Count, so an empty list clones to a zero-length array.
	    /// Unlike the copy constructor, it carries over IsUnique.
	    /// </summary>
	    public virtual Object Clone() {
		    Data data = this._data;
		    Int32 count = data.Count;
		    TextureFactoryList clone = new TextureFactoryList(count);
	        Array.Copy(data.Items, 0, clone._data.Items, 0, count);
	        clone._data.Count = count;
	        clone._data.IsUnique = data.IsUnique;
	        return clone;
	    }
	
	    public bool Contains(ITextureFactory value) {
	        return this.IndexOf(value) >= 0;
	    }
	
		/// <summary>
		/// A value of the wrong type throws InvalidCastException here instead of returning false.
		/// </summary>
		Boolean IList.Contains(Object value) {
			return this.Contains((ITextureFactory)value);
		}

		/// <summary>
		/// Both public overloads go through the ICollection implementation, so ValidateArray always
		/// runs first.
		/// </summary>
		public void CopyTo(ITextureFactory[] array) {
			((ICollection)this).CopyTo(array, 0);
		}

		public void CopyTo(ITextureFactory[] array, Int32 arrayIndex) {
			((ICollection)this).CopyTo(array, arrayIndex);
		}

	    /// <summary>
	    /// Once ValidateArray passes, Array.Copy still raises its own exception if the target
	    /// array's element type cannot hold ITextureFactory references.
	    /// </summary>
	    void ICollection.CopyTo(Array array, Int32 arrayIndex) {
		    this._data.ValidateArray(array, arrayIndex);
	        Array.Copy(this._data.Items, 0, array, arrayIndex, this._data.Count);
	    }

		/// <summary>
		/// The enumerator shares the holder and remembers the current Count.
		/// </summary>
		public ITextureFactoryEnumerator GetEnumerator() {
			return new Enumerator(this._data);
		}

		IEnumerator IEnumerable.GetEnumerator() {
			return (IEnumerator)this.GetEnumerator();
		}

	    /// <summary>
	    /// Matches by reference identity, because the object casts skip any overloaded == operator
	    /// and Equals is never called. Returns the first match, or -1 if there is none. A null
	    /// value finds the first null slot.
	    /// </summary>
	    public Int32 IndexOf(ITextureFactory value) {
	        Int32 length = this._data.Count;
		    ITextureFactory[] list = this._data.Items;
	        if (null == value) {
	            for (Int32 i = 0; i < length; ++i) {
	                if (null == list[i]) {
	                    return i;
	                }
	            }
	            return -1;
	        }
		    else {
            	for (Int32 i = 0; i < length; ++i) {
            	    if ((Object)value == (Object)list[i]) {
            	        return i;
            	    }
            	}
            	return -1;
		    }
	    }
	
		Int32 IList.IndexOf(Object value) {
			return this.IndexOf((ITextureFactory)value);
		}

	    /// <summary>
	    /// An index equal to Count appends. For example, with Count 3, Insert(1, x) moves slots 1
	    /// and 2 to 2 and 3, then writes x into slot 1.
	    /// </summary>
	    public virtual void Insert(Int32 index, ITextureFactory value) {
		    Int32 count = this._data.Count;
		    if (index < 0) {
				throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
		    }

		    if (index > count) {
				throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(244062));
		    }

	        if (this._data.IsUnique) {
				this.VerifyUnique(value);
	        }

		    if (count == this._data.Items.Length) {
				this._data.EnsureCapacity(count + 1);
		    }

	        if (index < count) {
	            Array.Copy(this._data.Items, index, this._data.Items, index + 1, count - index);
	        }

	        this._data.Items[index] = value;
	        this._data.Count++;
	    }

		void IList.Insert(Int32 index, Object value) {
			this.Insert(index, (ITextureFactory)value);
		}

		/// <summary>
		/// The wrapper shares the source's holder, so later changes through the source show through
		/// the wrapper.
		/// </summary>
		public static TextureFactoryList ReadOnly(TextureFactoryList collection) {
	        if (collection == null) {
				throw new BaseArgumentNullException(A.LN.L(243875));
	        }

	        return new ReadOnlyTextureFactoryList(collection._data);
		}

		/// <summary>
		/// Removes only the first occurrence, and a missing value is ignored. On a read-only
		/// wrapper this throws only when the value is found, because RemoveAt is the overridden
		/// call.
		/// </summary>
		public void Remove(ITextureFactory value) {
	        Int32 index = this.IndexOf(value);
	        if (index >= 0) {
	            this.RemoveAt(index);
	        }
	    }

		void IList.Remove(Object value) {
			this.Remove((ITextureFactory)value);
		}

		/// <summary>
		/// For example, with Count 4, RemoveAt(1) drops Count to 3, copies slots 2 and 3 down to 1
		/// and 2, and nulls slot 3.
		/// </summary>
		public virtual void RemoveAt(Int32 index) {
		    if (index < 0) {
				throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
		    }

		    if (index >= this._data.Count) {
				throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(244121));
		    }

			Data data									= this._data;
	        Int32 count									= --data.Count;
			ITextureFactory[] items						= this._data.Items;
	        if (index < count) {
	            Array.Copy(items, index + 1, items, index, count - index);
	        }
	
			// Clears the vacated last slot so the list no longer holds that reference.
			items[count]								= null;
		}

		/// <summary>
		/// For example, with Count 10, RemoveRange(2, 3) sets Count to 7, copies the 5 items from
		/// slot 5 down to slot 2, and then nulls slots 7 to 9.
		/// </summary>
		public virtual void RemoveRange(Int32 index, Int32 count) {
		    if (index < 0) {
				throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
		    }

		    if (count < 0) {
				throw new BaseArgumentOutOfRangeException(A.LN.L(243964), count, A.LN.L(243907));
		    }

		    if (index + count > this._data.Count) {
				throw new ArgumentException(A.LN.L(243975));
		    }

		    if (count == 0) {
		        return;
		    }

	        this._data.Count -= count;
	        if (index < this._data.Count) {
	            Array.Copy(this._data.Items, index + count, this._data.Items, index, this._data.Count - index);
	        }

	        Array.Clear(this._data.Items, this._data.Count, count);
	    }
	
	    public virtual void Reverse() {
		    if (this._data.Count > 1) {
	        	Array.Reverse(this._data.Items, 0, this._data.Count);
		    }
	    }
	
	    /// <summary>
	    /// The arguments are checked first; a count of 0 or 1 then leaves the items unchanged.
	    /// </summary>
	    public virtual void Reverse(int index, int count) {
		    if (index < 0) {
				throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
		    }

		    if (count < 0) {
				throw new BaseArgumentOutOfRangeException(A.LN.L(243964), count, A.LN.L(243907));
		    }

		    if (index + count > this._data.Count) {
				throw new ArgumentException(A.LN.L(243975));
		    }

		    if (count > 1 && this._data.Count > 1) {
	        	Array.Reverse(this._data.Items, index, count);
		    }
	    }
	
	    /// <summary>
	    /// Uses the default comparer, so each element must support comparison or Array.Sort throws
	    /// InvalidOperationException. Equal items may change their relative order.
	    /// </summary>
	    public virtual void Sort() {
		    if (this._data.Count > 1) {
	        	Array.Sort<ITextureFactory>(this._data.Items, 0, this._data.Count);
		    }
	    }
	
	    /// <summary>
	    /// Passing a null comparer makes Array.Sort fall back to the default comparison.
	    /// </summary>
	    public virtual void Sort(IComparer comparer) {
		    if (this._data.Count > 1) {
	        	Array.Sort(this._data.Items, 0, this._data.Count, comparer);
		    }
	    }
	
	    public virtual void Sort(int index, int count, IComparer comparer) {
		    if (index < 0) {
				throw new BaseArgumentOutOfRangeException(A.LN.L(241590), index, A.LN.L(243907));
		    }

		    if (count < 0) {
				throw new BaseArgumentOutOfRangeException(A.LN.L(243964), count, A.LN.L(243907));
		    }

		    if (index + count > this._data.Count) {
				throw new ArgumentException(A.LN.L(243975));
		    }

		    if (count > 1 && this._data.Count > 1) {
	        	Array.Sort(this._data.Items, index, count, comparer);
		    }
	    }
	
	    /// <summary>
	    /// Returns a new array of exactly Count length; the elements are the same references.
	    /// </summary>
	    public ITextureFactory[] ToArray() {
		    Data data = this._data;
	        ITextureFactory[] items = new ITextureFactory[data.Count];
	        Array.Copy(data.Items, items, data.Count);
	        return items;
	    }
	
	    /// <summary>
	    /// On an empty list this gives 16 slots, because SetCapacity turns a request for 0 into 16.
	    /// </summary>
	    public virtual void TrimToSize() {
		    Data data = this._data;
	        data.SetCapacity(data.Count);
	    }
		
		/// <summary>
		/// The count argument lets callers pass the used prefix of another list's larger array.
		/// Every item is checked before anything is copied, so a duplicate leaves the list
		/// unchanged.
		/// </summary>
		private void AddRange(ITextureFactory[] array, Int32 count) {
		    if (count == 0) {
				return;
		    }
		
			if (this._data.IsUnique) {
				// The first count items are checked against items
				// already in the list and against each other.
				for (Int32 i = 0; i < count; ++i) {
					this.VerifyUnique(array[i]);
					for (Int32 j = 0; j < i; ++j) {
						if ((Object)array[i] == (Object)array[j]) {
							throw new System.NotSupportedException(A.LN.L(244279));
						}
					}
				}
			}

	        // Grows at most once for the whole batch.
	        if (this._data.Count + count > this._data.Items.Length) {
				this._data.EnsureCapacity(this._data.Count + count);
	        }

	        Array.Copy(array, 0, this._data.Items, this._data.Count, count);
	        this._data.Count += count;
		}
		
		/// <summary>
		/// Walks from the end down to index 1. Any item whose first occurrence, as found by
		/// IndexOf, lies earlier than its own index is a duplicate. For example, [a, b, a] fails at
		/// index 2, because IndexOf(a) is 0.
		/// </summary>
		private void VerifyUnique() {
			ITextureFactory[] items = this._data.Items;
			for (Int32 index = this._data.Count - 1; index > 0; index--) {
				if (this.IndexOf(items[index]) < index) {
					throw new System.InvalidOperationException(A.LN.L(244188));
		        }
			}
		}

		/// <summary>
		/// Unlike the whole-list scan, this raises NotSupportedException.
		/// </summary>
		private void VerifyUnique(ITextureFactory obj) {
	        // Make sure obj doesn't already exist
	        if (this.IndexOf(obj) >= 0) {
				throw new System.NotSupportedException(A.LN.L(244279));
	        }
		}

		/// <summary>
		/// Passes when the value is absent, or when it is found only at the slot being overwritten.
		/// </summary>
		private void VerifyUnique(ITextureFactory value, Int32 index) {
	        Int32 foundAtIndex = this.IndexOf(value);
	        if (foundAtIndex >= 0) {
		        if (foundAtIndex != index) {
					throw new System.NotSupportedException(A.LN.L(244279));
		        }
	        }
		}

		/// <summary>
		/// Public mutable state read and written directly by the list, its enumerators and its
		/// wrapper. Items.Length is the capacity, and only the first Count slots hold entries.
		/// </summary>
		[System.Serializable()]	[NineRays.Obfuscator.NotObfuscateAttribute()]
		private sealed class Data {
			[NineRays.Obfuscator.NotObfuscateAttribute()]
			public const Int32 DefaultCapacity = 16;
			
			[NineRays.Obfuscator.NotObfuscateAttribute()]
			public ITextureFactory[] Items;
			
			[NineRays.Obfuscator.NotObfuscateAttribute()]
			public Int32 Count;
			
			[NineRays.Obfuscator.NotObfuscateAttribute()]
			public bool IsUnique;

			/// <summary>
			/// Checks, in order: null, more than one dimension, the empty-list shortcut, a negative
			/// index, an index past the end, and then room. For example, with Count 3, an array of
			/// length 5 and index 3, only 2 slots are free, so it throws.
			/// </summary>
			public void ValidateArray(Array array, Int32 index) {
				if (array == null) {
					throw new BaseArgumentNullException(A.LN.L(243896));
				}

		        if (array.Rank > 1) {
					throw new ArgumentException(A.LN.L(250221), A.LN.L(243896));
		        }

		        // This shortcut lets an empty list copy into a zero-length array at index 0, which
		        // the index check below would otherwise reject.
		        if (index == 0 && this.Count == 0) {
					return;
		        }

		        if (index < 0) {
					throw new BaseArgumentOutOfRangeException(A.LN.L(250294), index, A.LN.L(243907));
		        }

		        if (index >= array.Length) {
					throw new ArgumentException(A.LN.L(250315), A.LN.L(250294));
		        }

		        if (this.Count > array.Length - index) {
					throw new ArgumentException(A.LN.L(250396), A.LN.L(243896));
		        }
		    }

	        /// <summary>
	        /// Doubles the length, or uses 16 when the array is empty, and raises that to min if it
	        /// is still short. For example, length 16 with min 17 gives 32, and length 16 with min
	        /// 40 gives 40.
	        /// </summary>
	        public void EnsureCapacity(Int32 min) {
	            Int32 capacity = (this.Items.Length == 0) ? 16 : (this.Items.Length * 2);
	            if (capacity < min) {
		            capacity = min;
	            }

		        this.SetCapacity(capacity);
	        }

			/// <summary>
			/// Callers keep value at or above Count, so copying Count items always fits.
			/// </summary>
			public void SetCapacity(Int32 value) {
	            if (value == this.Items.Length) {
		            return;
				}
				
				// A request for zero capacity gets a fresh 16-slot array instead.
				if (value == 0) {
					this.Items = new ITextureFactory[16];
					return;
				}

				ITextureFactory[] array = new ITextureFactory[value];
	            Array.Copy(this.Items, array, this.Count);
	            this.Items = array;
			}
		}

		/// <summary>
		/// A cursor over the shared holder; it starts before the first item.
		/// </summary>
		[System.Serializable()]
		private sealed class Enumerator : ITextureFactoryEnumerator, IEnumerator {
			private readonly Data _data;
			/// <summary>
			/// Count at creation or at the last Reset, used to notice adds and removals.
			/// </summary>
			private Int32 _count;
			private Int32 _index;
		
			internal Enumerator(Data data) {
				this._data = data;
				this._count = data.Count;
				this._index = -1;
			}

		    public ITextureFactory Current {
				get {
		            // Checks against the live Count, so reading before the first MoveNext or after
		            // the end throws.
		            if (this._index < 0 || this._index >= this._data.Count) {
						throw new System.InvalidOperationException(A.LN.L(250503));
		            }

					return this._data.Items[this._index];
				}
		    }
		
		    object IEnumerator.Current {
				get {
		            return this.Current;
				}
		    }

			/// <summary>
			/// Only a change in Count is detected. Replacing, sorting or reversing items while
			/// enumerating goes unnoticed. For example, one Add after creation makes the next
			/// MoveNext throw.
			/// </summary>
			public bool MoveNext() {
	            if (this._count != this._data.Count) {
					throw new System.InvalidOperationException(A.LN.L(250588));
	            }

				return ++this._index < this._count;
			}

			/// <summary>
			/// Takes the current Count again, so after a change enumeration restarts from the
			/// beginning without throwing.
			/// </summary>
			public void Reset() {
				this._count = this._data.Count;
				this._index = -1;
			}
		}

		/// <summary>
		/// Every member that could change state throws NotSupportedException, while reads go to the
		/// base members over the shared holder. IList calls reach these overrides through the
		/// base's virtual methods.
		/// </summary>
		private sealed class ReadOnlyTextureFactoryList : TextureFactoryList {
			public ReadOnlyTextureFactoryList(Data data) : base(data) {}

			public override int Capacity {
				get {
					return base.Capacity;
				} 

				set {
					throw new System.NotSupportedException(A.LN.L(250695));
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

				set {
					throw new System.NotSupportedException(A.LN.L(250695));
				}
		    }

		    public override ITextureFactory this[int index] {
				get {
		            return base[index];
		        } 

		        set {
					throw new System.NotSupportedException(A.LN.L(250695));
		        } 
		    }

		    public override Int32 Add(ITextureFactory value) {
				throw new System.NotSupportedException(A.LN.L(250695));
		    }

			public override void AddRange(TextureFactoryList collection) {
				throw new System.NotSupportedException(A.LN.L(250695));
			}

			public override void AddRange(ITextureFactory[] array) {
				throw new System.NotSupportedException(A.LN.L(250695));
			}

			public override void Clear() {
				throw new System.NotSupportedException(A.LN.L(250695));
			}

			/// <summary>
			/// Wraps the holder of a fresh shallow copy, so the cloned view no longer follows the
			/// original.
			/// </summary>
			public override Object Clone() {
				return new ReadOnlyTextureFactoryList((Data)((TextureFactoryList)base.Clone())._data);
			}

			public override void Insert(int index, ITextureFactory value) {
				throw new System.NotSupportedException(A.LN.L(250695));
			}

			public override void RemoveAt(Int32 index) {
				throw new System.NotSupportedException(A.LN.L(250695));
			}

			public override void RemoveRange(Int32 index, Int32 count) {
				throw new System.NotSupportedException(A.LN.L(250695));
			}

			public override void Reverse() {
				throw new System.NotSupportedException(A.LN.L(250695));
			}

			public override void Reverse(int index, int count) {
				throw new System.NotSupportedException(A.LN.L(250695));
			}
			
			public override void Sort() {
				throw new System.NotSupportedException(A.LN.L(250695));
			}

			public override void Sort(IComparer comparer) {
				throw new System.NotSupportedException(A.LN.L(250695));
			}
		
			public override void Sort(int index, int count, IComparer comparer) {
				throw new System.NotSupportedException(A.LN.L(250695));
			}

			public override void TrimToSize() {
				throw new System.NotSupportedException(A.LN.L(250695));
			}
		}
	}
}
