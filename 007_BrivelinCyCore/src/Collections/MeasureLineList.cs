/*
 * Keeps an ordered, growable list of BMeasureLine references in an array held by a private Data
 * object. Count marks how many leading slots are in use, and the rest of the array is spare
 * capacity. The public list, its enumerators and any read-only wrapper hold the same Data
 * instance, so a change made through the list is seen by the other two. When IsUnique is on,
 * additions and replacements are checked by reference against the items already present and are
 * rejected with an exception. Enumerators remember Count when created and throw if Count changes
 * while they run, and the IList members cast their object arguments and forward to the typed
 * methods.
 */
using System;
using NineRays.Obfuscator;

namespace Brivelin.CyCore.Collections {
	[Serializable]
	public class MeasureLineList: IMeasureLineList, IMeasureLineCollection, System.Collections.IList, System.Collections.ICollection, System.Collections.IEnumerable, ICloneable
	{
        /// <summary>
        /// Holds the whole mutable state of a list: the backing array, the number of slots in use
        /// and the uniqueness flag. Keeping it in a separate object lets a read-only wrapper and
        /// enumerators reference the very same storage instead of a copy, so growth that swaps
        /// Items for a larger array is visible to all of them.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1815:OverrideEqualsAndOperatorEqualsOnValueTypes", Justification = "Equals, ==, and != are not supported.")]
        [System.Serializable]
        [NotObfuscate]
        private sealed class Data {
            /// <summary>
            /// Size used when a growing list starts from a zero-length array, and also the size
            /// SetCapacity allocates when asked for zero.
            /// </summary>
            [NotObfuscate]
            public const int DefaultCapacity = 16;
			#pragma warning disable 618
            /// <summary>
            /// Backing array; the slots from Count up to Items.Length are spare, and the removal
            /// methods set the slots they vacate back to null.
            /// </summary>
            [NotObfuscate]
            public Brivelin.CyCore.Measurement.BMeasureLine[] Items; 
			#pragma warning restore 618
            /// <summary>
            /// Also the value that enumerators compare against to detect that items were added or
            /// removed.
            /// </summary>
            [NotObfuscate]
            public int Count; // list size
            /// <summary>
            /// When true, Add, Insert, AddRange and the indexer setter refuse a value already in
            /// the list by reference; the list's IsUnique setter checks the existing items before
            /// turning it on.
            /// </summary>
            [NotObfuscate]
            public bool IsUnique;

            public Data() {}

            /// <summary>
            /// Checks the arguments of ICollection.CopyTo before Array.Copy runs, so the caller
            /// gets an argument exception naming the bad parameter rather than a failure partway
            /// through. An empty list copied to index 0 returns early, which lets a zero-length
            /// destination pass even though index 0 is not below its length. For a list of 5 items,
            /// an 8-slot array and index 4, only 4 slots remain, so the last check throws.
            /// </summary>
            public void Validate(Array array, int index)
            {
                if(array == null) throw new ArgumentNullException(A.UA.L(40765));
                if(array.Rank > 1) throw new ArgumentException(A.UA.L(127872), A.UA.L(40765));
                if(index == 0 && this.Count == 0) return;
                if(index < 0) throw new ArgumentOutOfRangeException(A.UA.L(127945), index, A.UA.L(40641));
                if(index >= array.Length) throw new ArgumentException(A.UA.L(127966), A.UA.L(127945));
                if(this.Count > array.Length - index) throw new ArgumentException(A.UA.L(128047), A.UA.L(40765));
            }

            /// <summary>
            /// Grows Items to hold at least min entries, doubling so that repeated Add calls rarely
            /// reallocate. A zero-length array jumps straight to DefaultCapacity; otherwise the
            /// length doubles, and if doubling still falls short the exact minimum is used. With 10
            /// slots and a request for 33, doubling gives 20, which is below 33, so 33 slots are
            /// allocated.
            /// </summary>
            public void EnsureCapacity(int min)
            {
                int capacity = this.Items.Length == 0 ? DefaultCapacity : this.Items.Length * 2;
                if(capacity < min) capacity = min;
                SetCapacity(capacity);
            }

            /// <summary>
            /// Replaces Items with an array of the requested size and copies the first Count
            /// entries into it; the callers never pass a value below Count, since a shorter array
            /// would make Array.Copy throw. Asking for the current length does nothing, and asking
            /// for zero allocates DefaultCapacity slots rather than an empty array.
            /// </summary>
            public void SetCapacity(int value)
            {
                if(value == this.Items.Length) return;
                if(value == 0)
                {
					#pragma warning disable 618
                    Items = new Brivelin.CyCore.Measurement.BMeasureLine[DefaultCapacity];
					#pragma warning restore 618
                }
                else
                {
					Brivelin.CyCore.Measurement.BMeasureLine[] newBMeasureLine = new Brivelin.CyCore.Measurement.BMeasureLine[value];
                    Array.Copy(this.Items, newBMeasureLine, this.Count);
                    this.Items = newBMeasureLine;
                }
            }
        }

        /// <summary>
        /// Walks the shared Data by position. It records Count at creation, and MoveNext throws
        /// when Count differs, so adding or removing items during enumeration is caught; replacing
        /// an item in place, sorting or reversing leaves Count alone and is not detected.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1815:OverrideEqualsAndOperatorEqualsOnValueTypes", Justification = "Equals, ==, and != are not supported.")]
        [System.Serializable]
        private sealed class Enumerator: IMeasureLineEnumerator, System.Collections.IEnumerator  {
            private readonly Data _data;
            private int _count;
            private int _index;

            internal Enumerator(Data data)
            {
                this._data = data;
                this._count = data.Count;
                // Starts before the first item, so Current is invalid until the first MoveNext.
                this._index = -1;
            }

            [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
            object System.Collections.IEnumerator.Current {
                get {return this.Current;}
            }

            public Brivelin.CyCore.Measurement.BMeasureLine Current {
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
                get { 
                    // Bounds are checked against the live Count, so Current throws before the
                    // first MoveNext, after MoveNext has returned false, and after removals shrink
                    // the list below the current position.
                    if(_index < 0 || _index >= _data.Count) {
                        throw new InvalidOperationException(A.UA.L(128154));
                    }
                    return _data.Items[_index];
                }
            }

			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public bool MoveNext()
            {
                if(_count != _data.Count) {
                    throw new InvalidOperationException(A.UA.L(128239));
                }
                // The index is pre-incremented and compared with the saved count: with 2 items the
                // calls yield true, true, then false, leaving the index at 2.
                return ++this._index < this._count;
            }

			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public void Reset()
            {
                // Re-reading Count lets the same enumerator be used again after the list has
                // changed size.
                this._count = this._data.Count;
                this._index = -1;
            }
        }

        /// <summary>
        /// Read-only view returned by ReadOnly. It is built on the caller's Data object rather than
        /// a copy, so later changes made through the original list show up in the view. The
        /// overridden members that would change contents, order, capacity or the uniqueness flag
        /// throw NotSupportedException, while reads and searches run the base code unchanged.
        /// Remove is blocked as well because it ends in the overridden RemoveAt, and the IList
        /// members reach the same overrides.
        /// </summary>
        private sealed class ReadOnlyBMeasureCollection: MeasureLineList   
        {
            public ReadOnlyBMeasureCollection(Data data) : base(data) {}
            public override int Capacity {
                get { return base.Capacity; }
                [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
                set { throw new NotSupportedException(A.UA.L(128346)); }
            }
            /// <summary>
            /// Reports a fixed size because Add, Insert and the removal methods throw here.
            /// </summary>
            public override bool IsFixedSize {
                get { return true; }
            }
            public override bool IsReadOnly {
                get { return true; }
            }
            public override bool IsUnique {
                get { return base.IsUnique; }
				[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
                set { throw new NotSupportedException(A.UA.L(128346)); }
            }
            [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public override Brivelin.CyCore.Measurement.BMeasureLine this[int index] {
                get { return base[index];}
                set { throw new NotSupportedException(A.UA.L(128346)); }
            }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public override int Add(Brivelin.CyCore.Measurement.BMeasureLine value)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public override void AddRange(MeasureLineList collection)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public override void AddRange(Brivelin.CyCore.Measurement.BMeasureLine[] array)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public override void Clear()
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
			/// <summary>
			/// The base Clone copies the items into new storage, and only that new Data is wrapped,
			/// so the returned view is a read-only snapshot detached from both this view and the
			/// original list.
			/// </summary>
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
            public override object Clone()
            {
                return new ReadOnlyBMeasureCollection(((MeasureLineList)base.Clone())._data);
            }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public override void Insert(int index, Brivelin.CyCore.Measurement.BMeasureLine value)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public override void RemoveAt(int index)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public override void RemoveRange(int index, int count)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public override void Reverse()
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public override void Reverse(int index, int count)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public override void Sort()
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public override void Sort(System.Collections.IComparer comparer)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public override void Sort(int index, int count, System.Collections.IComparer comparer)
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            public override void TrimToSize()
            {
                throw new NotSupportedException(A.UA.L(128346));
            }
        }

        /// <summary>
        /// The one state object for this list; it is readonly so the reference shared with wrappers
        /// and enumerators never changes, while its contents do.
        /// </summary>
        [NotObfuscate]
        private readonly Data _data;

		/// <summary>
		/// Used by the read-only wrapper to adopt existing storage without allocating or copying.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
        private MeasureLineList(Data data)
        {
            _data = data;
        }

		#pragma warning disable 618
        /// <summary>
        /// Starts with DefaultCapacity empty slots and IsUnique off.
        /// </summary>
        public MeasureLineList()
        {
            this._data = new Data();
            this._data.Items = new Brivelin.CyCore.Measurement.BMeasureLine[Data.DefaultCapacity];
        }

        /// <summary>
        /// A capacity of zero gives a zero-length array; the first Add then grows it to
        /// DefaultCapacity through EnsureCapacity.
        /// </summary>
        public MeasureLineList(int capacity)
        {
            if(capacity < 0) throw new ArgumentOutOfRangeException(A.UA.L(41131), capacity, A.UA.L(40641));

            this._data = new Data();
            this._data.Items = new Brivelin.CyCore.Measurement.BMeasureLine[capacity];
        }

        /// <summary>
        /// Sizes the array to exactly the source's Count and copies only its used slots. The
        /// two-argument AddRange is the private, non-virtual one, and the new Data starts with
        /// IsUnique off, so no uniqueness check runs and the source's flag is not carried over.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
        public MeasureLineList(MeasureLineList collection)

        {
            if(collection == null) throw new ArgumentNullException(A.UA.L(35415));

            this._data = new Data();
            this._data.Items = new Brivelin.CyCore.Measurement.BMeasureLine[collection.Count];
            this.AddRange(collection._data.Items, collection.Count);
        }

        /// <summary>
        /// Copies the array's references into a new backing array of the same length. Null elements
        /// are kept, and IsUnique starts off, so duplicates are accepted.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
        public MeasureLineList(Brivelin.CyCore.Measurement.BMeasureLine[] array)
        {
            if(array == null) throw new ArgumentNullException(A.UA.L(40765));

            this._data = new Data();
            this._data.Items = new Brivelin.CyCore.Measurement.BMeasureLine[array.Length];
            this.AddRange(array, array.Length);
        }
		#pragma warning restore 618

        /// <summary>
        /// Reading gives the backing array length, which may exceed Count. Setting a value below
        /// Count throws so that no live item is cut off. Setting 0 on an empty list whose array is
        /// not already zero-length gives DefaultCapacity slots, because of how SetCapacity treats
        /// zero.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
        public virtual int Capacity {
			get { return this._data.Items.Length; }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            set {
                if(value < this._data.Count) throw new ArgumentOutOfRangeException(A.UA.L(40559), value, A.UA.L(40576));

                this._data.SetCapacity(value);
            }
        }

        public int Count {
			get { return this._data.Count; }
        }

        public virtual bool IsFixedSize {
			get { return false; }
        }

        public virtual bool IsReadOnly {
			get { return false; }
        }

        public bool IsSynchronized {
			get { return false; }
        }

        /// <summary>
        /// Turning the flag on first scans the existing items and throws InvalidOperationException
        /// on a duplicate, which leaves the flag off; turning it off just clears it. Setting the
        /// current value returns at once, so the scan does not repeat.
        /// </summary>
        public virtual bool IsUnique {
			get { return this._data.IsUnique; }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
			set { 
				if(value == this._data.IsUnique) return;
				if(value == true) EnsureUnique(); 
				this._data.IsUnique = value; 
			}
        }

        /// <summary>
        /// Both accessors accept only 0 through Count - 1, so spare capacity slots cannot be
        /// reached. Under IsUnique the setter passes the target index, so writing an item back to
        /// the slot it already occupies is allowed, while placing it at a second position throws.
        /// </summary>
        public virtual Brivelin.CyCore.Measurement.BMeasureLine this[int index] {
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
            get {
                if(index < 0) throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
                if(index >= this._data.Count) throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
                return this._data.Items[index];
            }
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
			set {
                if(index < 0) throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
                if(index >= this._data.Count) throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
                if(this._data.IsUnique) EnsureUnique(value, index);
                this._data.Items[index] = value; 
			}
        }

        object System.Collections.IList.this[int index] {
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
			get { return this[index];}
			// The cast runs before the typed setter, so a value of another type throws
			// InvalidCastException ahead of the index checks.
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
			set { this[index] = (Brivelin.CyCore.Measurement.BMeasureLine)value; }
        }

        /// <summary>
        /// Returns the Data object, so a read-only wrapper and the list it wraps lock on the same
        /// object.
        /// </summary>
        public object SyncRoot {
			get { return this._data; }
        }

		/// <summary>
		/// Checks uniqueness before growing, so a rejected value leaves capacity and Count
		/// unchanged. Growth happens only when the array is full: at Count 16 with 16 slots,
		/// EnsureCapacity(17) doubles the array to 32.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
        public virtual int Add(Brivelin.CyCore.Measurement.BMeasureLine value)
        {
            if(this._data.IsUnique) EnsureUnique(value);
            int i = _data.Count;
            if (i == this._data.Items.Length)
                _data.EnsureCapacity(i + 1);
            this._data.Items[i] = value;
            // The post-increment returns the old Count, which is the new item's index.
            return _data.Count++;
        }

		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
        int System.Collections.IList.Add(object value)
        {
            return Add((Brivelin.CyCore.Measurement.BMeasureLine)value);
        }

        /// <summary>
        /// Passes the source's backing array together with its Count, so the spare slots beyond
        /// Count are not copied.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
        public virtual void AddRange(MeasureLineList collection)
        {
            if(collection == null) throw new ArgumentNullException(A.UA.L(35415));
            AddRange(collection._data.Items, collection.Count);
        }

        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
        public virtual void AddRange(Brivelin.CyCore.Measurement.BMeasureLine[] array)
        {
            if(array == null) throw new ArgumentNullException(A.UA.L(40765));
            AddRange(array, array.Length);
        }

		/// <summary>
		/// Nulls only the used slots and keeps the array, so capacity is unchanged; an empty list
		/// returns before touching the array.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
        public virtual void Clear()
        {
            if (_data.Count == 0)
                return;
            Array.Clear(_data.Items, 0, _data.Count);
            _data.Count = 0;
        }

		/// <summary>
		/// Shallow copy: the new list gets its own array of exactly Count slots holding the same
		/// BMeasureLine references, plus the same IsUnique flag. Copy, by contrast, clones each
		/// item.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
        public virtual object Clone()
        {
            MeasureLineList clone = new MeasureLineList(_data.Count);
            Array.Copy(this._data.Items, 0, clone._data.Items, 0, _data.Count);
            clone._data.Count = _data.Count;
            clone._data.IsUnique = _data.IsUnique; 
            return clone;
        }

        /// <summary>
        /// Uses IndexOf, so membership is decided by reference, not by any Equals override.
        /// </summary>
        public bool Contains(Brivelin.CyCore.Measurement.BMeasureLine value)
        {
            return IndexOf(value) >= 0;
        }

        bool System.Collections.IList.Contains(object value)
        {
            return Contains((Brivelin.CyCore.Measurement.BMeasureLine)value);
        }

        /// <summary>
        /// Deep copy: each non-null item is cloned through its own Clone, and null slots stay null.
        /// The new list's array has exactly Count slots, and it starts with IsUnique off whatever
        /// this list's flag is.
        /// </summary>
        public MeasureLineList Copy()
        {
            int count = _data.Count;
            MeasureLineList collection = new MeasureLineList(count);
			#pragma warning disable 618
            Brivelin.CyCore.Measurement.BMeasureLine[] a = _data.Items;
            Brivelin.CyCore.Measurement.BMeasureLine[] b = collection._data.Items;
			#pragma warning restore 618
            for(int i = 0; i < count; i++) {
                if(a[i] != null)
                    b[i] = (Brivelin.CyCore.Measurement.BMeasureLine)a[i].Clone();
            }
            collection._data.Count = count;
            return collection;
        }

        /// <summary>
        /// Both typed overloads go through the ICollection implementation, so the same Validate
        /// checks apply.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
        public void CopyTo(Brivelin.CyCore.Measurement.BMeasureLine[] array)
        {
            ((System.Collections.ICollection)this).CopyTo(array, 0);
        }

        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
        public void CopyTo(Brivelin.CyCore.Measurement.BMeasureLine[] array, int arrayIndex)
        {
            ((System.Collections.ICollection)this).CopyTo(array, arrayIndex);
        }

		/// <summary>
		/// Validate runs first, so a null, multi-dimensional or too-short destination throws before
		/// Array.Copy writes anything.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
        void System.Collections.ICollection.CopyTo(Array array, int arrayIndex)
        {
            _data.Validate(array, arrayIndex);
            Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
        }
        
        /// <summary>
        /// Each call gives a fresh enumerator over the live Data, not a snapshot of the items.
        /// </summary>
        public IMeasureLineEnumerator GetEnumerator()
        {
            return new Enumerator(_data);
        }

        /// <summary>
        /// The cast succeeds because Enumerator implements both interfaces.
        /// </summary>
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return (System.Collections.IEnumerator)GetEnumerator();
        }

		/// <summary>
		/// Scans only the first Count slots and returns the first match, or -1. Null gets its own
		/// loop that looks for a null slot; any other value is compared through object casts, so an
		/// overloaded == or Equals on the item type plays no part. The uniqueness helpers depend on
		/// this returning the first occurrence.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
        public int IndexOf(Brivelin.CyCore.Measurement.BMeasureLine value)
        {
            int count = _data.Count;
			#pragma warning disable 618
            Brivelin.CyCore.Measurement.BMeasureLine[] items;
            items = _data.Items;
            if(value == null) {
                for(int i = 0; i < count; i++)
                    if(items[i] == null) return i;
                return -1;
            } else {
                for(int i = 0; i < count; i++)
                    if((object)value == (object)items[i]) return i;
            }
            return -1;
			#pragma warning restore 618
        }

        int System.Collections.IList.IndexOf(object value)
        {
            return IndexOf((Brivelin.CyCore.Measurement.BMeasureLine)value);
        }

        /// <summary>
        /// index may equal Count, which appends. Uniqueness is checked before the array grows or
        /// shifts, so a rejected value changes nothing. With Count 3 and index 1, the items in
        /// slots 1 and 2 move to slots 2 and 3, and the new value goes into slot 1.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
        public virtual void Insert(int index, Brivelin.CyCore.Measurement.BMeasureLine value)
        {
            int count = this._data.Count;
            if(index < 0) throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
            if(index > count) throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40776));
            if(this._data.IsUnique) EnsureUnique(value);
            if(count == this._data.Items.Length) this._data.EnsureCapacity(count + 1);
            if(index < count) Array.Copy(this._data.Items, index, this._data.Items, index + 1, count - index);
            this._data.Items[index] = value;
            this._data.Count++;
        }

		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
        void System.Collections.IList.Insert(int index, object value)
        {
            Insert(index, (Brivelin.CyCore.Measurement.BMeasureLine)value);
        }

		/// <summary>
		/// Wraps the given list's own Data, so the result is a live view, not a copy.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
        public static MeasureLineList ReadOnly(MeasureLineList collection)
        {
            if(collection == null) throw new ArgumentNullException(A.UA.L(35415));
            return new ReadOnlyBMeasureCollection(collection._data);
        }

        /// <summary>
        /// Removes only the first reference match and does nothing when the value is absent. It
        /// goes through the virtual RemoveAt, which the read-only wrapper blocks.
        /// </summary>
        public void Remove(Brivelin.CyCore.Measurement.BMeasureLine value)
        {
            int index = IndexOf(value);
            if(index >= 0) RemoveAt(index);
        }

        void System.Collections.IList.Remove(object value)
        {
            Remove((Brivelin.CyCore.Measurement.BMeasureLine)value);
        }

        /// <summary>
        /// Count is decremented first and then serves as the index of the last used slot. With
        /// Count 4 and index 1, Count becomes 3, slots 2 and 3 move to 1 and 2, and slot 3 is set
        /// to null so the spare slot holds no stale reference.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
        public virtual void RemoveAt(int index)
        {
            if(index < 0) throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
            if(index >= this._data.Count) throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40698));
            int count = --this._data.Count;
            Brivelin.CyCore.Measurement.BMeasureLine[] items = this._data.Items;
            if(index < count) Array.Copy(items, index + 1, items, index, count - index);
            items[count] = null;
        }

		/// <summary>
		/// index + count may equal Count, so a range ending at the last item is accepted. With
		/// Count 10, index 2 and count 3, Count drops to 7, the five items from slot 5 move down to
		/// slot 2, and slots 7 to 9 are cleared. A zero count returns before any change.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
        public virtual void RemoveRange(int index, int count)
        {
            if(index < 0) throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
            if(count < 0) throw new ArgumentOutOfRangeException(A.UA.L(40835), count, A.UA.L(40641));
            if(index + count > _data.Count) throw new ArgumentException(A.UA.L(40846));
            if (count == 0)
                return;
            _data.Count -= count;

			#pragma warning disable 618
            if (index < _data.Count)
                Array.Copy(this._data.Items, index + count, this._data.Items, index, _data.Count - index);
            Array.Clear(_data.Items, _data.Count, count);
			#pragma warning restore 618
        }

		/// <summary>
		/// Only the used slots are reversed; lists of zero or one item are left alone.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
        public virtual void Reverse()
        {
            if (_data.Count > 1)
                Array.Reverse(_data.Items, 0, _data.Count);
        }

		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
        public virtual void Reverse(int index, int count)
        {
            if(index < 0) throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
            if(count < 0) throw new ArgumentOutOfRangeException(A.UA.L(40835), count, A.UA.L(40641));
            if(index + count > _data.Count) throw new ArgumentException(A.UA.L(40846));
            // A range of fewer than two items is already its own reverse, so no call is made.
            if (count > 1 && _data.Count > 1) Array.Reverse(_data.Items, index, count);
        }

        /// <summary>
        /// Sorts the used slots with the default comparer of the element type; Array.Sort throws
        /// InvalidOperationException if the items cannot be compared that way.
        /// </summary>
        public virtual void Sort()
        {
			#pragma warning disable 618
            if (_data.Count > 1) Array.Sort<Brivelin.CyCore.Measurement.BMeasureLine>(_data.Items, 0, _data.Count);
			#pragma warning restore 618
        }

        /// <summary>
        /// A null comparer makes Array.Sort fall back to the default comparison.
        /// </summary>
        public virtual void Sort(System.Collections.IComparer comparer)
        {
            if (_data.Count > 1) Array.Sort(_data.Items, 0, _data.Count, comparer);
        }

		/// <summary>
		/// Bounds are checked the same way as in RemoveRange; the sort runs only when there are at
		/// least two items to order.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
        public virtual void Sort(int index, int count, System.Collections.IComparer comparer)
        {
            if(index < 0) throw new ArgumentOutOfRangeException(A.UA.L(9338), index, A.UA.L(40641));
            if(count < 0) throw new ArgumentOutOfRangeException(A.UA.L(40835), count, A.UA.L(40641));
            if(index + count > _data.Count) throw new ArgumentException(A.UA.L(40846));
            if (count > 1) {
                if (_data.Count > 1) Array.Sort(_data.Items, index, count, comparer);
            }
        }

        /// <summary>
        /// Returns a new array of exactly Count references, or a zero-length array for an empty
        /// list; the items themselves are shared with the list.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1819:PropertiesShouldNotReturnArrays")]
        public Brivelin.CyCore.Measurement.BMeasureLine[] ToArray()
        {
			#pragma warning disable 618
            Brivelin.CyCore.Measurement.BMeasureLine[] elements = new Brivelin.CyCore.Measurement.BMeasureLine[_data.Count];
			#pragma warning restore 618

            Array.Copy(_data.Items, elements, _data.Count);
            return elements;
        }

        /// <summary>
        /// Shrinks the array to Count. On an empty list whose array is not already zero-length this
        /// allocates DefaultCapacity slots, because SetCapacity treats zero that way.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors")]
        public virtual void TrimToSize()
        {
                _data.SetCapacity(_data.Count);
        }

		#pragma warning disable 618
        /// <summary>
        /// Shared by the two copying constructors and both public AddRange overloads; the count
        /// argument lets a source list pass its whole backing array while only its used slots are
        /// copied.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
        private void AddRange(Brivelin.CyCore.Measurement.BMeasureLine[] array, int count)
        {
            if(count == 0) return;
            // Every element is checked against the items already present before anything is
            // copied, so a rejected range leaves the list unchanged. Items inside the
            // incoming array are also compared with each other.
            if(_data.IsUnique) {for(int i = 0; i < count; i++) {
                EnsureUnique(array[i]);
                for(int j = 0; j < i; j++) if((object)array[i] == (object)array[j]) throw new NotSupportedException(A.UA.L(41024));
            } }
            // Grows only when the incoming items do not fit in the spare slots; EnsureCapacity may
            // then allocate more than the exact sum.
            if (this._data.Count + count > this._data.Items.Length)
                this._data.EnsureCapacity(this._data.Count + count);
            Array.Copy(array, 0, this._data.Items, this._data.Count, count);
            this._data.Count += count;
        }
		#pragma warning restore 618

        /// <summary>
        /// Walks from the last item down to index 1 and asks IndexOf for the first occurrence of
        /// each item; a result below the current index means there is an earlier duplicate. For the
        /// items a, b, a, the check at index 2 finds a at 0 and throws. Index 0 is skipped because
        /// nothing precedes it.
        /// </summary>
        private void EnsureUnique()
        {
			#pragma warning disable 618
            Brivelin.CyCore.Measurement.BMeasureLine[] items = _data.Items;
			#pragma warning restore 618
            for(int index = this._data.Count - 1; index > 0; index--) 
                if(IndexOf(items[index]) < index) 
                    throw new InvalidOperationException(A.UA.L(40933));
        }

		#pragma warning disable 618
        /// <summary>
        /// Rejects any value already present, including a second null when a null is already
        /// stored.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
        private void EnsureUnique(Brivelin.CyCore.Measurement.BMeasureLine value)
        {
            if(IndexOf(value) >= 0)
                throw new NotSupportedException(A.UA.L(41024));
        }

        /// <summary>
        /// Allows the value only if it is absent or its first occurrence is the slot being written,
        /// so reassigning an item to its own position passes.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:Validateargumentsofpublicmethods")]
        private void EnsureUnique(Brivelin.CyCore.Measurement.BMeasureLine value, int index)
        {
            int i = IndexOf(value);
            if(i >= 0)
                if(i != index) throw new NotSupportedException(A.UA.L(41024));
        }
    }
}
