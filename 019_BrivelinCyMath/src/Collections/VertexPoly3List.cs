/*
 * Keeps an ordered, growable list of VertexPoly3 references in an array that is over-allocated,
 * with a separate count of used slots, and exposes it through both a typed API and the non-generic
 * IList and ICollection interfaces. All storage lives in one shared Data object: the list, its
 * enumerators and any read-only wrapper read the same array, count and uniqueness flag. Membership
 * is decided by reference identity, so Contains, Remove and the optional uniqueness mode treat
 * equal but distinct objects as different. Growth doubles the array, with 16 slots as the starting
 * size.
 */
#region Using directives

using Brivelin.CyMath.Geo3D;
using Brivelin.PrilaZo;

using NineRays.Obfuscator;

using System;
using System.Collections;

#endregion

namespace Brivelin.CyMath.Collections
{
    /// <summary>
    /// A VertexPoly3 list whose interface-typed members (IList.Add, IList.Insert and the IList
    /// indexer) cast object arguments to VertexPoly3, so a value of another type fails with an
    /// InvalidCastException, while null passes through and is stored.
    /// </summary>
    [Serializable]
    public class VertexPoly3List : IVertexPoly3List, IList, ICloneable
    {

        #region Fields and Constructors

        /// <summary>
        /// All mutable state sits here rather than in the list itself, so a read-only wrapper and
        /// every enumerator that share this Data object see changes made through the owning list.
        /// </summary>
        [NotObfuscate]
        private readonly Data _data;

        /// <summary>
        /// Used only by ReadOnlyCollection, so a wrapper reuses the caller's storage instead of
        /// copying it.
        /// </summary>
        private VertexPoly3List( Data data )
        {
            _data = data;
        }

        /// <summary>
        /// Starts with 16 slots, the same value as Data.InitalCapacity, so the first 16 Adds need
        /// no reallocation.
        /// </summary>
        public VertexPoly3List()
        {
            _data = new Data();
            _data.Items = new VertexPoly3[16];
        }

        /// <summary>
        /// A capacity of 0 is allowed; the first Add then grows the array to InitalCapacity through
        /// EnsureCapacity.
        /// </summary>
        public VertexPoly3List( Int32 capacity )
        {
            if( capacity < 0 )
            {
                throw new BaseArgumentOutOfRangeException( "capacity", capacity, Resources.ArgumentOutOfRange_NeedNonNegNum );
            }
            _data = new Data();
            _data.Items = new VertexPoly3[capacity];
        }

        /// <summary>
        /// Copies only the source's first Count slots, and the new list is not in unique mode, so
        /// AddRange runs no duplicate checks here; the VertexPoly3 objects themselves are shared,
        /// not cloned.
        /// </summary>
        public VertexPoly3List( VertexPoly3List collection )
        {
            if( collection == null )
            {
                throw new BaseArgumentNullException( "collection" );
            }
            _data = new Data();
            _data.Items = new VertexPoly3[collection.Count];
            // Passing collection.Count keeps the source's unused trailing slots out of the copy.
            AddRange( collection._data.Items, collection.Count );
        }

        /// <summary>
        /// The new array is sized exactly to the input, so no growth happens during AddRange;
        /// element references are shared with the input array.
        /// </summary>
        public VertexPoly3List( VertexPoly3[] array )
        {
            if( array == null )
            {
                throw new BaseArgumentNullException( "array" );
            }
            _data = new Data();
            _data.Items = new VertexPoly3[array.Length];
            AddRange( array, array.Length );
        }

        #endregion Fields and Constructors

        #region Properties

        /// <summary>
        /// Reading gives the allocated slot count, which is at least Count; setting below Count
        /// throws, and setting it equal to the current length does nothing.
        /// </summary>
        public virtual Int32 Capacity
        {
            get
            {
                return _data.Items.Length;
            }
            set
            {
                if( value < _data.Count )
                {
                    throw new BaseArgumentOutOfRangeException( "value", value, Resources.ArgumentOutOfRange_SmallCapacity );
                }
                _data.SetCapacity( value );
            }
        }

        public Int32 Count
        {
            get
            {
                return _data.Count;
            }
        }

        /// <summary>
        /// Virtual so the read-only wrapper can report true while this list stays growable.
        /// </summary>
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

        /// <summary>
        /// Always false; callers that need locking can lock on SyncRoot.
        /// </summary>
        public Boolean IsSynchronized
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// Turning uniqueness on first scans the current items and throws if any reference occurs
        /// twice, leaving the flag off; turning it off needs no check.
        /// </summary>
        public virtual Boolean IsUnique
        {
            get
            {
                return _data.IsUnique;
            }
            set
            {
                if( value == _data.IsUnique )
                {
                    return;
                }    
                if( value )
                {
                    VerifyNotHavingDuplicates();
                }
                _data.IsUnique = value;
            }
        }

        /// <summary>
        /// The bounds check uses Count, not the array length, so the spare slots beyond Count are
        /// never reachable through the indexer.
        /// </summary>
        public virtual VertexPoly3 this[Int32 index]
        {
            get
            {
                if( index < 0 )
                {
                    throw new BaseArgumentOutOfRangeException( "index", index, Resources.ArgumentOutOfRange_NeedNonNegNum );
                }
                if( index >= _data.Count )
                {
                    throw new BaseArgumentOutOfRangeException( "index", index, Resources.ArgumentOutOfRange_Index );
                }
                return _data.Items[index];
            }
            set
            {
                if( index < 0 )
                {
                    throw new BaseArgumentOutOfRangeException( "index", index, Resources.ArgumentOutOfRange_NeedNonNegNum );
                }
                if( index >= _data.Count )
                {
                    throw new BaseArgumentOutOfRangeException( "index", index, Resources.ArgumentOutOfRange_Index );
                }
                // In unique mode a value may be written back to its own index, but writing a
                // reference that already sits at another index throws.
                if( _data.IsUnique )
                {
                    VerifyValueOnlyHasSameIndexIfAlreadyExist( value, index );
                }
                _data.Items[index] = value;
            }
        }

        Object IList.this[Int32 index]
        {
            get
            {
                return this[index];
            }
            set
            {
                this[index] = (VertexPoly3)value;
            }
        }

        /// <summary>
        /// Returns the shared Data object, so the list and any read-only wrapper over it lock on
        /// the same object.
        /// </summary>
        public object SyncRoot
        {
            get
            {
                return _data;
            }
        }

        #endregion Properties

        #region Methods

        /// <summary>
        /// Returns the index of the new item, which is the old Count: with Count 3 the value goes
        /// to slot 3, Count becomes 4 and 3 is returned.
        /// </summary>
        public virtual Int32 Add( VertexPoly3 value )
        {
            if( _data.IsUnique )
            {
                VerifyValueDoesNotAlreadyExists( value );
            }
            Int32 count = _data.Count;
            // Growth happens only when every slot is used; for a full 16-slot array
            // EnsureCapacity(17) doubles it to 32.
            if( count == _data.Items.Length )
            {
                _data.EnsureCapacity( count + 1 );
            }    
            _data.Items[count] = value;
            return _data.Count++;
        }

        Int32 IList.Add( object value )
        {
            return Add( (VertexPoly3)value );
        }

        /// <summary>
        /// Reads the source's array directly but limits the copy to its Count, so its spare slots
        /// are never appended.
        /// </summary>
        public virtual void AddRange( VertexPoly3List collection )
        {
            if( collection == null )
            {
                throw new BaseArgumentNullException( "collection" );
            }
            AddRange( collection._data.Items, collection.Count );
        }

        public virtual void AddRange( VertexPoly3[] array )
        {
            if( array == null )
            {
                throw new BaseArgumentNullException( "array" );
            }
            AddRange( array, array.Length );
        }

        /// <summary>
        /// The used part of the array must already be sorted with the same comparer; as with
        /// Array.BinarySearch, a miss returns the bitwise complement of the index where the value
        /// would be inserted.
        /// </summary>
        public Int32 BinarySearch( VertexPoly3 value, IComparer comparer )
        {
            return Array.BinarySearch( _data.Items, 0, _data.Count, value, comparer );
        }

        /// <summary>
        /// index and count must describe a range inside the used part of the list: with Count 10,
        /// index 8 and count 3 fails because 8 + 3 exceeds 10.
        /// </summary>
        public Int32 BinarySearch( Int32 index, Int32 count, VertexPoly3 value, IComparer comparer )
        {
            if( index < 0 )
            {
                throw new BaseArgumentOutOfRangeException( "index", index, Resources.ArgumentOutOfRange_NeedNonNegNum );
            }
            if( count < 0 )
            {
                throw new BaseArgumentOutOfRangeException( "count", count, Resources.ArgumentOutOfRange_NeedNonNegNum );    
            }
            if( ( index + count ) > _data.Count )
            {
                throw new BaseArgumentException( Resources.Argument_InvalidOffLen );
            }
            return Array.BinarySearch( _data.Items, index, count, value, comparer );
        }

        /// <summary>
        /// Nulls the used slots so the list no longer holds references to them; capacity is kept.
        /// </summary>
        public virtual void Clear()
        {
            if( _data.Count == 0 )
            {
                return;
            }    
            Array.Clear( _data.Items, 0, _data.Count );
            _data.Count = 0;
        }

        /// <summary>
        /// Shallow copy: the new list holds the same VertexPoly3 references and also copies the
        /// uniqueness flag, with capacity trimmed to the current Count.
        /// </summary>
        public virtual Object Clone()
        {
            VertexPoly3List l = new VertexPoly3List( _data.Count );
            Array.Copy( _data.Items, 0, l._data.Items,  0, _data.Count );
            l._data.Count = _data.Count;
            l._data.IsUnique = _data.IsUnique;
            return l;
        }

        public Boolean Contains( VertexPoly3 value )
        {
            return IndexOf( value ) >= 0;
        }

        Boolean IList.Contains( object value )
        {
            return Contains( (VertexPoly3)value );
        }

        /// <summary>
        /// Deep copy: each non-null element is replaced by its own Clone result and null slots stay
        /// null; the uniqueness flag is not copied, so the copy starts with it off.
        /// </summary>
        public VertexPoly3List Copy()
        {
            Int32 count = _data.Count;
            VertexPoly3List l = new VertexPoly3List( count );
            VertexPoly3[] items = _data.Items;
            VertexPoly3[] destinationArray = l._data.Items;
            for( Int32 i = 0; i < count; i++ )
            {
                if( items[i] != null )
                {
                    destinationArray[i] = (VertexPoly3)items[i].Clone();
                }    
            }
            l._data.Count = count;
            return l;
        }

        public void CopyTo( VertexPoly3[] array )
        {
            CopyTo( array, 0 );
        }

        /// <summary>
        /// Routes through ICollection.CopyTo so the typed overloads share the same destination
        /// checks.
        /// </summary>
        public void CopyTo( VertexPoly3[] array, Int32 arrayIndex )
        {
            ( (ICollection)this ).CopyTo( array, arrayIndex );
        }

        /// <summary>
        /// Only the first Count items are copied; the checks in VerifyDestination run before
        /// anything is written.
        /// </summary>
        void ICollection.CopyTo( Array array, Int32 index )
        {
            _data.VerifyDestination( array, index );
            Array.Copy( _data.Items, 0, array, index, _data.Count );
        }

        /// <summary>
        /// The enumerator reads the shared Data object, so it walks the live array rather than a
        /// snapshot of it.
        /// </summary>
        public IVertexPoly3Enumerator GetEnumerator()
        {
            return new Enumerator( _data );
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return (IEnumerator)GetEnumerator();
        }

        /// <summary>
        /// Matches by reference only, returning the first such slot, and a null value finds the
        /// first null slot; Contains, Remove and every uniqueness check depend on this identity
        /// match.
        /// </summary>
        public Int32 IndexOf( VertexPoly3 value )
        {
            Int32 count = _data.Count;
            VertexPoly3[] items = _data.Items;
            if( value == null )
            {
                for( Int32 i = 0; i < count; i++ )
                {
                    if( items[i] == null )
                    {
                        return i;
                    }
                }
                return -1;
            }
            for( Int32 j = 0; j < count; j++ )
            {
                if( (Object)value == (Object)items[j] )
                {
                    return j;
                }    
            }
            return -1;
        }

        Int32 IList.IndexOf( object value )
        {
            return IndexOf( (VertexPoly3)value );
        }

        /// <summary>
        /// index may equal Count, which appends; otherwise the items from index onward move one
        /// slot right, so inserting at 1 into [A, B, C] gives [A, X, B, C].
        /// </summary>
        public virtual void Insert( Int32 index, VertexPoly3 value )
        {
            Int32 count = _data.Count;
            if( index < 0 )
            {
                throw new BaseArgumentOutOfRangeException( "index", index, Resources.ArgumentOutOfRange_NeedNonNegNum );
            }
            if( index > count )
            {
                throw new BaseArgumentOutOfRangeException( "index", index, Resources.ArgumentOutOfRange_ListInsert );
            }
            if( _data.IsUnique )
            {
                VerifyValueDoesNotAlreadyExists( value );
            }
            // Grows before shifting, because the shift writes into slot Count, which must exist.
            if( count == _data.Items.Length )
            {
                _data.EnsureCapacity( count + 1 );
            }
            if( index < count )
            {
                Array.Copy( _data.Items, index, _data.Items, index + 1, count - index );
            }
            _data.Items[index] = value;
            _data.Count++;
        }

        void IList.Insert( Int32 index, Object value )
        {
            Insert( index, (VertexPoly3)value );
        }

        /// <summary>
        /// The wrapper shares the original's Data, so later changes made through the original list
        /// are visible through it.
        /// </summary>
        public static VertexPoly3List ReadOnly( VertexPoly3List collection )
        {
            if( collection == null )
            {
                throw new BaseArgumentNullException( "collection" );
            }
            return new ReadOnlyCollection( collection._data );
        }

        /// <summary>
        /// Removes only the first slot holding that same reference; a value that is not found is
        /// ignored without an error.
        /// </summary>
        public void Remove( VertexPoly3 value )
        {
            Int32 index = IndexOf( value );
            if( index >= 0 )
            {
                RemoveAt( index );
            }
        }

        void IList.Remove( Object value )
        {
            Remove( (VertexPoly3)value );
        }

        /// <summary>
        /// Count is decremented first and the tail shifted left: with Count 5 and index 1, slots 2
        /// to 4 move to 1 to 3, and slot 4 is set to null so the list drops its reference.
        /// </summary>
        public virtual void RemoveAt( Int32 index )
        {
            if( index < 0 )
            {
                throw new BaseArgumentOutOfRangeException( "index", index, Resources.ArgumentOutOfRange_NeedNonNegNum );
            }
            if( index >= _data.Count )
            {
                throw new BaseArgumentOutOfRangeException( "index", index, Resources.ArgumentOutOfRange_Index );
            }
            Data data = _data;
            Int32 count = data.Count - 1;
            data.Count = count;
            Int32 num2 = count;
            VertexPoly3[] items = _data.Items;
            if( index < num2 )
            {
                Array.Copy( items, ( index + 1 ), items, index, ( num2 - index ) );
            }
            items[num2] = null;
        }

        /// <summary>
        /// With Count 10, index 2 and count 3, Count becomes 7, slots 5 to 9 move to 2 to 6, and
        /// slots 7 to 9 are cleared.
        /// </summary>
        public virtual void RemoveRange( Int32 index, Int32 count )
        {
            if( index < 0 )
            {
                throw new BaseArgumentOutOfRangeException( "index", index, Resources.ArgumentOutOfRange_NeedNonNegNum );
            }
            if( count < 0 )
            {
                throw new BaseArgumentOutOfRangeException( "count", count, Resources.ArgumentOutOfRange_NeedNonNegNum );    
            }
            if( ( index + count ) > _data.Count )
            {
                throw new BaseArgumentException( Resources.Argument_InvalidOffLen );
            }
            // A zero count is accepted after the range check and changes nothing.
            if( count == 0 )
            {
                return;
            }
            _data.Count -= count;
            if( index < _data.Count )
            {
                Array.Copy( _data.Items, index + count, _data.Items, index, _data.Count - index );
            }
            Array.Clear( _data.Items, _data.Count, count );
        }

        public virtual void Reverse()
        {
            if( _data.Count > 1 )
            {
                Array.Reverse( _data.Items, 0, _data.Count );
            }
        }

        /// <summary>
        /// Reverses only the given range in place; ranges of fewer than two items are left as they
        /// are.
        /// </summary>
        public virtual void Reverse( Int32 index, Int32 count )
        {
            if( index < 0 )
            {
                throw new BaseArgumentOutOfRangeException( "index", index, Resources.ArgumentOutOfRange_NeedNonNegNum );
            }
            if( count < 0 )
            {
                throw new BaseArgumentOutOfRangeException( "count", count, Resources.ArgumentOutOfRange_NeedNonNegNum );    
            }
            if( ( index + count ) > _data.Count )
            {
                throw new BaseArgumentException( Resources.Argument_InvalidOffLen );
            }
            if( ( count > 1 ) && ( _data.Count > 1 ) )
            {
                Array.Reverse( _data.Items, index, count );
            }
        }

        /// <summary>
        /// Sorts the used slots with the default comparer of Array.Sort, so the elements must be
        /// comparable; uniqueness is unaffected because no reference is added or removed.
        /// </summary>
        public virtual void Sort()
        {
            if( _data.Count > 1 )
            {
                Array.Sort<VertexPoly3>( _data.Items, 0, _data.Count );
            }
        }

        /// <summary>
        /// Only the first Count slots are sorted, so the null spare slots never take part in the
        /// comparison.
        /// </summary>
        public virtual void Sort( IComparer comparer )
        {
            if( _data.Count > 1 )
            {
                Array.Sort( _data.Items, 0, _data.Count, comparer );
            }
        }

        /// <summary>
        /// The range is checked against Count like the other range methods before Array.Sort is
        /// called.
        /// </summary>
        public virtual void Sort( Int32 index, Int32 count, IComparer comparer )
        {
            if( index < 0 )
            {
                throw new BaseArgumentOutOfRangeException( "index", index, Resources.ArgumentOutOfRange_NeedNonNegNum );
            }
            if( count < 0 )
            {
                throw new BaseArgumentOutOfRangeException( "count", count, Resources.ArgumentOutOfRange_NeedNonNegNum );    
            }
            if( ( index + count ) > _data.Count )
            {
                throw new BaseArgumentException( Resources.Argument_InvalidOffLen );
            }
            if( ( count > 1 ) && ( _data.Count > 1 ) )
            {
                Array.Sort( _data.Items, index, count, comparer );
            }
        }

        /// <summary>
        /// The returned array is exactly Count long and independent of the list's array, though it
        /// holds the same element references.
        /// </summary>
        public VertexPoly3[] ToArray()
        {
            VertexPoly3[] arrayDestination = new VertexPoly3[_data.Count];
            Array.Copy( _data.Items, arrayDestination, _data.Count );
            return arrayDestination;
        }

        /// <summary>
        /// Shrinks the array to Count; on an empty list SetCapacity treats zero as a request for
        /// InitalCapacity slots.
        /// </summary>
        public virtual void TrimToSize()
        {
            _data.SetCapacity( _data.Count );
        }

        #endregion Methods

        #region Support

        /// <summary>
        /// Shared by both constructors and both public AddRange overloads; colSize bounds how much
        /// of values is read, which lets a source list pass its oversized array.
        /// </summary>
        private void AddRange( VertexPoly3[] values, Int32 colSize )
        {
            if( colSize == 0 )
            {
                return;
            }
            // Every check runs before anything is copied, so a duplicate leaves the list
            // unchanged.
            if( _data.IsUnique )
            {
                // This scans the first colSize slots of the array, and it also compares values
                // within the batch to each other by reference.
                for( Int32 i = 0; i < colSize; i++ )
                {
                    VerifyValueDoesNotAlreadyExists( values[i] );
                    for( Int32 j = 0; j < i; j++ )
                    {
                        if( (Object)values[i] == (Object)values[j] )
                        {
                            throw new BaseNotSupportedException( Resources.NotSupported_AlreadyExists );
                        }
                    }
                }
            }
            // One growth step sized for the whole batch: adding 40 items to an empty 16-slot list
            // asks EnsureCapacity for 40, and because doubling gives only 32, the array becomes
            // 40.
            if( ( _data.Count + colSize ) > _data.Items.Length )
            {
                _data.EnsureCapacity( _data.Count + colSize );
            }
            Array.Copy( values, 0, _data.Items, _data.Count, colSize );
            _data.Count += colSize;
        }

        /// <summary>
        /// Walks from the end and asks IndexOf for the first slot holding the same reference; an
        /// answer below i means an earlier copy exists. Slot 0 needs no check, since any duplicate
        /// of it would be found at a later index.
        /// </summary>
        private void VerifyNotHavingDuplicates()
        {
            VertexPoly3[] items = _data.Items;
            for( Int32 i = _data.Count - 1; i > 0; i-- )
            {
                if( IndexOf( items[i] ) < i )
                {
                    throw new InvalidOperationException( Resources.InvalidOperation_NotUnique );    
                }
            }
        }

        /// <summary>
        /// Used before adding a new value in unique mode; a null value also counts as present if a
        /// null slot already exists.
        /// </summary>
        private void VerifyValueDoesNotAlreadyExists( VertexPoly3 value )
        {
            if( IndexOf( value ) >= 0 )
            {
                throw new BaseNotSupportedException( Resources.NotSupported_AlreadyExists );
            }
        }

        /// <summary>
        /// Lets an indexer write keep a value at its current slot while rejecting a reference that
        /// lives elsewhere in the list.
        /// </summary>
        private void VerifyValueOnlyHasSameIndexIfAlreadyExist( VertexPoly3 value, Int32 currentIndex )
        {
            Int32 index = IndexOf( value );
            if( ( ( index >= 0 ) && ( index != currentIndex ) ) )
            {
                throw new BaseNotSupportedException( Resources.NotSupported_AlreadyExists );
            }
        }

        #endregion Support

        #region Types

        /// <summary>
        /// Holds the array, the used count and the uniqueness flag, and owns growth, so every
        /// object sharing it sees one consistent state.
        /// </summary>
        [Serializable]
        [NotObfuscate]
        private sealed class Data
        {
            #region Fields

            /// <summary>
            /// Starting size for an empty array when it grows, and also used when a capacity of
            /// zero is requested.
            /// </summary>
            [NotObfuscate]
            public const Int32 InitalCapacity = 16;
            [NotObfuscate]
            public VertexPoly3[] Items;
            [NotObfuscate]
            public Int32 Count;
            [NotObfuscate]
            public Boolean IsUnique;

            #endregion Fields

            #region Methods

            /// <summary>
            /// Checks the destination of a copy: it must be non-null and one-dimensional, and it
            /// must have room for Count items starting at destinationIndex.
            /// </summary>
            public void VerifyDestination( Array array, Int32 destinationIndex )
            {
                if( array == null )
                {
                    throw new BaseArgumentNullException( "array" );
                }
                if( array.Rank > 1 )
                {
                    throw new BaseArgumentException( Resources.Arg_RankMultiDimNotSupported, "array" );
                }
                // Lets an empty list copy into an empty array at index 0, which the
                // destinationIndex >= array.Length check below would otherwise reject.
                if( destinationIndex == 0 && Count == 0 )
                {
                    return;
                }
                if( destinationIndex < 0 )
                {
                    throw new BaseArgumentOutOfRangeException( "destinationIndex", destinationIndex, Resources.ArgumentOutOfRange_NeedNonNegNum );
                }
                if( destinationIndex >= array.Length )
                {
                    throw new BaseArgumentException( Resources.Argument_IndexOutOfArrayBounds, "destinationIndex" );    
                }
                // With Count 5, a 7-slot array and index 3, only 4 slots remain, so this throws.
                if( Count > ( array.Length - destinationIndex ) )
                {
                    throw new BaseArgumentException( Resources.Arg_ArrayPlusOffTooSmall, "array" );
                }
            }

            /// <summary>
            /// Grows to the larger of twice the current length and min, or to InitalCapacity when
            /// the array is empty and min is smaller: a 10-slot array asked for 11 becomes 20.
            /// </summary>
            public void EnsureCapacity( Int32 min )
            {
                Int32 num = Items.Length == 0 ? InitalCapacity : Items.Length * 2;
                if( num < min )
                {
                    num = min;
                }
                SetCapacity( num );
            }

            /// <summary>
            /// Copies only the first Count items into the new array, so callers must never pass a
            /// value below Count, which the Capacity setter enforces.
            /// </summary>
            public void SetCapacity( Int32 value )
            {
                if( value == Items.Length )
                {
                    return;
                }    
                // A zero request gives an InitalCapacity array instead of an empty one.
                if( value == 0 )
                {
                    Items = new VertexPoly3[InitalCapacity];
                    return;
                }
                VertexPoly3[] collection = new VertexPoly3[value];
                Array.Copy( Items, collection, Count );
                Items = collection;
            }

            #endregion Methods
        }

        /// <summary>
        /// Walks the shared Data from index -1 and treats any change in Count since it was created
        /// or reset as a modification of the list.
        /// </summary>
        [Serializable]
        private sealed class Enumerator : IVertexPoly3Enumerator, IEnumerator
        {
            #region Fields

            private readonly Data _data;
            /// <summary>
            /// Count taken when the enumerator is made; MoveNext compares it with the live Count to
            /// detect adds and removes.
            /// </summary>
            private Int32 _count;
            private Int32 _index = -1;

            #endregion Fields

            #region Constructors

            internal Enumerator( Data data )
            {
                _data = data;
                _count = data.Count;
            }

            #endregion Constructors

            #region Properties

            /// <summary>
            /// Throws before the first MoveNext and after MoveNext has returned false, because the
            /// index is then outside 0 to Count - 1.
            /// </summary>
            public VertexPoly3 Current
            {
                get
                {
                    if( ( _index < 0 ) || ( _index >= _data.Count ) )
                    {
                        throw new InvalidOperationException( Resources.InvalidOperation_BadEnumOpNoUsable );    
                    }
                    return _data.Items[_index];
                }
            }

            Object IEnumerator.Current
            {
                get
                {
                    return Current;
                }
            }

            #endregion Properties

            #region Methods

            /// <summary>
            /// Returns false once the index passes the snapshot count; an Add, Insert or Remove
            /// that changed Count makes the next call throw instead.
            /// </summary>
            public Boolean MoveNext()
            {
                if( _count != _data.Count )
                {
                    throw new InvalidOperationException( Resources.InvalidOperation_EnumFailedVersion );
                }
                return ++_index < _count;
            }

            /// <summary>
            /// Takes a fresh count, so an enumerator can be reused after the list has changed.
            /// </summary>
            public void Reset()
            {
                _count = _data.Count;
                _index = -1;
            }

            #endregion Methods
        }

        /// <summary>
        /// A view over another list's Data in which every member that could change the items, their
        /// order, capacity or the uniqueness flag throws, while reads go to the shared storage.
        /// </summary>
        private sealed class ReadOnlyCollection : VertexPoly3List
        {
            public ReadOnlyCollection( Data data )
                : base( data )
            {
            }

            /// <summary>
            /// Reading capacity works, but resizing would reallocate the shared array, so the
            /// setter throws.
            /// </summary>
            public override Int32 Capacity
            {
                get
                {
                    return base.Capacity;
                }
                set
                {
                    throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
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

            /// <summary>
            /// The flag can be read but not changed through the wrapper.
            /// </summary>
            public override Boolean IsUnique
            {
                get
                {
                    return base.IsUnique;
                }
                set
                {
                    throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
                }
            }

            /// <summary>
            /// Reads keep the base bounds checks; any write throws.
            /// </summary>
            public override VertexPoly3 this[Int32 index]
            {
                get
                {
                    return base[index];
                }
                set
                {
                    throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
                }
            }

            public override Int32 Add( VertexPoly3 value )
            {
                throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
            }

            public override void AddRange( VertexPoly3List collection )
            {
                throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
            }

            public override void AddRange( VertexPoly3[] array )
            {
                throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
            }

            public override void Clear()
            {
                throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
            }

            /// <summary>
            /// base.Clone builds an independent copy of the items and the uniqueness flag, and that
            /// copy's Data is wrapped again, so the clone is read-only but no longer sees changes
            /// to the original list.
            /// </summary>
            public override Object Clone()
            {
                return new ReadOnlyCollection( ( (VertexPoly3List)base.Clone() )._data );
            }

            public override void Insert( Int32 index, VertexPoly3 value )
            {
                throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
            }

            public override void RemoveAt( Int32 index )
            {
                throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
            }

            public override void RemoveRange( Int32 index, Int32 count )
            {
                throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
            }

            public override void Reverse()
            {
                throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
            }

            public override void Reverse( Int32 index, Int32 count )
            {
                throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
            }

            public override void Sort()
            {
                throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
            }

            public override void Sort( IComparer comparer )
            {
                throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
            }

            public override void Sort( Int32 index, Int32 count, IComparer comparer )
            {
                throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
            }

            /// <summary>
            /// Trimming would reallocate the shared array, so it is refused like the other changes.
            /// </summary>
            public override void TrimToSize()
            {
                throw new BaseNotSupportedException( Resources.NotSupported_ReadOnlyCollection );
            }
        }

        #endregion Types
    }
}
