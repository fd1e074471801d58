/*
 * Keeps BaseOpeningContour references in a growable array with list operations, optional rejection
 * of equal elements, sorting, searching and read-only views. All state lives in one nested Data
 * object holding the array, the live count and the uniqueness flag. The list, its enumerators and
 * any read-only wrapper made by ReadOnly all point at that same object, so a change made through
 * the list is seen by each of them. Only the first Count slots of the array hold elements, and
 * Clear, RemoveAt and RemoveRange null the slots they vacate. Growth goes through
 * EnsureMinimumCapacity, which doubles the array or jumps straight to the needed size.
 */
using System;
using System.Collections;
using Brivelin.CyAEC.Elements;

namespace Brivelin.CyAEC.Collections
{

    [Serializable]
    public class BaseOpeningContourList : IBaseOpeningContourList, IBaseOpeningContourCollection, IList, ICollection, IEnumerable, ICloneable
    {
        #region Constants


        /// <summary>
        /// Size used by the parameterless constructor, by the first growth of a zero-length array,
        /// and by SetCapacity when it is asked for zero.
        /// </summary>
        [NineRays.Obfuscator.NotObfuscate]        private const int _defaultCapacity=16;
        #endregion

        #region Data

        /// <summary>
        /// Holds everything a list instance owns, so wrappers and enumerators can share it by
        /// reference instead of copying it.
        /// </summary>
        [Serializable]
        [NineRays.Obfuscator.NotObfuscate]        private sealed class Data
        {

            /// <summary>
            /// Backing store; its length is the capacity and may exceed Count.
            /// </summary>
            [NineRays.Obfuscator.NotObfuscate]            public BaseOpeningContour[] Items;
            /// <summary>
            /// Number of slots in use, counted from index 0.
            /// </summary>
            [NineRays.Obfuscator.NotObfuscate]            public int Count;
            /// <summary>
            /// When true, adding, inserting or setting an element that == an element already
            /// present throws NotSupportedException.
            /// </summary>
            [NineRays.Obfuscator.NotObfuscate]            public bool IsUnique;


            public Data()
            {
            }


            /// <summary>
            /// Validates a CopyTo target before Array.Copy runs. An empty list copying to index 0
            /// passes even when the array is empty. Otherwise arrayIndex must lie inside the array
            /// and leave room for Count items: Count 3 into a 5-long array passes at index 2 and
            /// fails at index 3.
            /// </summary>
            public void EnsureSizeForCopyTo(Array array, int arrayIndex)
            {
                if(array==null)
                    throw new ArgumentNullException("array");
                if(array.Rank>1)
                    throw new ArgumentException("Multidimensional arrays are not supported","array");
                if(arrayIndex==0 && Count==0)
                    return;
                if(arrayIndex<0)
                    throw new ArgumentOutOfRangeException("arrayIndex",arrayIndex,"arrayIndex is less than zero");
                if(arrayIndex>=array.Length)
                    throw new ArgumentException("arrayIndex is equal or greater than length of array","arrayIndex");
                if(Count>array.Length-arrayIndex)
                    throw new ArgumentException("The number of elements in array is greater than available space from arrayIndex to the end of the destination array","array");
            }


            /// <summary>
            /// Grows to at least min. A zero-length array goes to 16 and anything else doubles; if
            /// that still falls short, the size becomes min. For example, 16 slots and a request
            /// for 50 gives 32, which is below 50, so 50 is used.
            /// </summary>
            public void EnsureMinimumCapacity(int min)
            {
                int n=(Items.Length==0)?
                                            _defaultCapacity:
                                            Items.Length*2;
                if(n<min)
                    n=min;
                SetCapacity(n);
            }


            /// <summary>
            /// Reallocates to exactly value slots and copies the first Count items across. A
            /// request for zero yields a 16-slot array, so TrimToSize on an empty list leaves 16
            /// slots. Callers must keep value at or above Count, as the Capacity setter does, or
            /// Array.Copy fails.
            /// </summary>
            public void SetCapacity(int value)
            {
                if(value==Items.Length)
                    return;
                if(value==0)
                {
                    Items=new BaseOpeningContour[_defaultCapacity];
                    return;
                }
                BaseOpeningContour[] array;
                array=new BaseOpeningContour[value];
                Array.Copy(Items,array,Count);
                Items=array;
            }
        }

        #endregion

        #region Private fields

        /// <summary>
        /// Shared state; readonly so the reference never changes, though its contents do.
        /// </summary>
        [NineRays.Obfuscator.NotObfuscate]        private readonly Data _data;
        #endregion

        #region CTR

        /// <summary>
        /// Used by ReadOnlyListImpl to wrap an existing Data without copying it.
        /// </summary>
        private BaseOpeningContourList(Data data)
        {
            _data=data;
        }


        public BaseOpeningContourList()
        {
            _data=new Data();
            _data.Items=new BaseOpeningContour[_defaultCapacity];
        }


        /// <summary>
        /// A capacity of zero is allowed; the first Add then grows the array to 16 slots.
        /// </summary>
        public BaseOpeningContourList(int capacity)
        {
            if(capacity<0)
                throw new ArgumentOutOfRangeException("capacity",capacity,"capacity is less than zero");
            _data=new Data();
            _data.Items=new BaseOpeningContour[capacity];
        }


        /// <summary>
        /// Copies the source's elements by reference into an exact-size array. The new list starts
        /// with IsUnique false, so no duplicate check runs.
        /// </summary>
        public BaseOpeningContourList(BaseOpeningContourList collection)
        {
            if(collection==null)
                throw new ArgumentNullException("collection");
            _data=new Data();
            _data.Items=new BaseOpeningContour[collection.Count];
            AddRangeImpl(collection._data.Items,collection.Count);
        }


        public BaseOpeningContourList(BaseOpeningContour[] array)
        {
            if(array==null)
                throw new ArgumentNullException("array");
            _data=new Data();
            _data.Items=new BaseOpeningContour[array.Length];
            AddRangeImpl(array,array.Length);
        }
        #endregion

        #region Fields

        /// <summary>
        /// Setting below Count throws; setting a value equal to the current length does nothing.
        /// </summary>
        public virtual int Capacity
        {
            get{ return _data.Items.Length; }
            set
            {
                if(value<_data.Count)
                    throw new ArgumentOutOfRangeException("value",value,"value is less than count");
                _data.SetCapacity(value);
            }
        }


        public int Count
        {get{return _data.Count;}}


        public virtual bool IsFixedSize
        {get{return false;}}


        public virtual bool IsReadOnly
        {get{return false;}}


        public bool IsSynchronized
        {get{return false;}}


        /// <summary>
        /// Turning the flag on first scans the existing items and throws InvalidOperationException
        /// on any duplicate, which leaves the flag off. Turning it off needs no check.
        /// </summary>
        public virtual bool IsUnique
        {
            get{ return _data.IsUnique; }
            set
            {
                if(value==_data.IsUnique)
                    return;
                if(value)
                    UniqueCheckImpl();
                _data.IsUnique=value;
            }
        }


        public virtual BaseOpeningContour this[int index]
        {
            get
            {
                if(index<0)
                    throw new ArgumentOutOfRangeException("index",index,"index is less than zero");
                if(index>=_data.Count)
                    throw new ArgumentOutOfRangeException("index",index,"index is equal or greater than count");
                return _data.Items[index];
            }
            // With IsUnique set, assigning a value that already sits at this same index is
            // allowed, but one found at another index throws.
            set
            {
                if(index<0)
                    throw new ArgumentOutOfRangeException("index",index,"index is less than zero");
                if(index>=_data.Count)
                    throw new ArgumentOutOfRangeException("index",index,"index is equal or greater than count");
                if(_data.IsUnique)
                    UniqueCheckImpl(value,index);
                _data.Items[index]=value;
            }
        }


        /// <summary>
        /// Non-generic access. A value of another type makes the cast throw InvalidCastException,
        /// while null passes through.
        /// </summary>
        object IList.this[int index]
        {
            get{ return this[index]; }
            set{ this[index]=(BaseOpeningContour)value; }
        }


        /// <summary>
        /// The Data object is the lock target, so a read-only wrapper and its source share the same
        /// SyncRoot.
        /// </summary>
        public object SyncRoot
        {get{return _data;}}
        #endregion

        #region Methods

        /// <summary>
        /// Grows only when the array is full, stores at index Count, then returns the old Count
        /// through the post-increment, which is the new element's index.
        /// </summary>
        public virtual int Add(BaseOpeningContour value)
        {
            if(_data.IsUnique)
                UniqueCheckImpl(value);
            int index=_data.Count;
            if(index==_data.Items.Length)
                _data.EnsureMinimumCapacity(index+1);
            _data.Items[index]=value;
            return _data.Count++;
        }


        int IList.Add(object value)
        {
            return Add((BaseOpeningContour)value);
        }


        public virtual void AddRange(BaseOpeningContourList collection)
        {
            if(collection==null)
                throw new ArgumentNullException("collection");
            AddRangeImpl(collection._data.Items,collection.Count);
        }


        public virtual void AddRange(BaseOpeningContour[] array)
        {
            if(array==null)
                throw new ArgumentNullException("array");
            AddRangeImpl(array,array.Length);
        }


        /// <summary>
        /// Searches only the used slots. The list must already be sorted by the same comparer, and
        /// the result follows Array.BinarySearch, which is negative when the value is not found.
        /// </summary>
        public int BinarySearch(BaseOpeningContour value,IComparer comparer)
        {
            return Array.BinarySearch(_data.Items,0,_data.Count,value,comparer);
        }


        /// <summary>
        /// The range is checked against Count rather than the array length, so empty trailing slots
        /// are never searched.
        /// </summary>
        public int BinarySearch(int index,int count,BaseOpeningContour value,IComparer comparer)
        {
            if(index<0)
                throw new ArgumentOutOfRangeException("index",index,"index is less than zero");
            if(count<0)
                throw new ArgumentOutOfRangeException("count",count,"count is less than zero");
            if(index+count>_data.Count)
                throw new ArgumentException("index and count do not denote a valid range of elements");
            return Array.BinarySearch(_data.Items,index,count,value,comparer);
        }


        /// <summary>
        /// Nulls the used slots so no references are held, but keeps the capacity.
        /// </summary>
        public virtual void Clear()
        {
            if(_data.Count==0)
                return;
            Array.Clear(_data.Items,0,_data.Count);
            _data.Count=0;
        }


        /// <summary>
        /// Shallow copy: the new list holds the same element references and keeps IsUnique.
        /// </summary>
        public virtual object Clone()
        {
            BaseOpeningContourList list;
            list=new BaseOpeningContourList(_data.Count);
            Array.Copy(_data.Items,0,list._data.Items,0,_data.Count);
            list._data.Count=_data.Count;
            list._data.IsUnique=_data.IsUnique;
            return list;
        }


        public bool Contains(BaseOpeningContour value)
        {
            return IndexOf(value)>=0;
        }


        bool IList.Contains(object value)
        {
            return Contains((BaseOpeningContour)value);
        }


        /// <summary>
        /// Deep copy: each non-null element is replaced by its own Clone result, and nulls stay
        /// null. The new list's IsUnique keeps its default value of false.
        /// </summary>
        public BaseOpeningContourList Copy()
        {
            int n=_data.Count;
            BaseOpeningContourList dest=new BaseOpeningContourList(n);
            BaseOpeningContour[] src=_data.Items;
            BaseOpeningContour[] dst=dest._data.Items;
            for(int i=0;i<n;i++)
            {
                if(src[i]!=null)
                    dst[i]=(BaseOpeningContour)src[i].Clone();
            }
            dest._data.Count=n;
            return dest;
        }


        public void CopyTo(BaseOpeningContour[] array)
        {
            ((ICollection)this).CopyTo(array,0);
        }

        public void CopyTo(BaseOpeningContour[] array,int arrayIndex)
        {
            ((ICollection)this).CopyTo(array,arrayIndex);
        }

        /// <summary>
        /// Both typed CopyTo overloads land here, so all of them share one set of bound checks.
        /// </summary>
        void ICollection.CopyTo(Array array,int arrayIndex)
        {
            _data.EnsureSizeForCopyTo(array,arrayIndex);
            Array.Copy(_data.Items,0,array,arrayIndex,_data.Count);
        }


        /// <summary>
        /// The enumerator reads the shared Data directly rather than a snapshot of the items.
        /// </summary>
        public IBaseOpeningContourEnumerator GetEnumerator()
        {
            return new Enumerator(_data);
        }


        IEnumerator IEnumerable.GetEnumerator()
        {
            return (IEnumerator)GetEnumerator();
        }


        /// <summary>
        /// Returns the index of the first match among the used slots, comparing with ==, or -1 when
        /// nothing matches. A null value gets its own loop that looks for the first null slot.
        /// </summary>
        public int IndexOf(BaseOpeningContour value)
        {
            int n=_data.Count;
            BaseOpeningContour[] array=_data.Items;
            if(value==null)
            {
                for(int i=0;i<n;i++)
                    if(array[i]==null)
                        return i;
                return -1;
            }
            for(int i=0;i<n;i++)
                if(value==array[i])
                    return i;
            return -1;
        }


        int IList.IndexOf(object value)
        {
            return IndexOf((BaseOpeningContour)value);
        }


        /// <summary>
        /// An index equal to Count appends. The uniqueness check and any growth happen before the
        /// shift, so a rejected value leaves the list unchanged. For Count 4 and index 1, items
        /// 1..3 move to 2..4 and the value lands at 1.
        /// </summary>
        public virtual void Insert(int index,BaseOpeningContour value)
        {
            int count=_data.Count;
            if(index<0)
                throw new ArgumentOutOfRangeException("index",index,"index is less than zero");
            if(index>count)
                throw new ArgumentOutOfRangeException("index",index,"index equal or is greater than count");
            if(_data.IsUnique)
                UniqueCheckImpl(value);
            if(count==_data.Items.Length)
                _data.EnsureMinimumCapacity(count+1);
            if(index<count)
                Array.Copy(_data.Items,index,_data.Items,index+1,count-index);
            _data.Items[index]=value;
            _data.Count++;
        }


        void IList.Insert(int index,object value)
        {
            Insert(index,(BaseOpeningContour)value);
        }


        /// <summary>
        /// The wrapper shares this list's Data, so later changes made through the source list show
        /// up in the wrapper, while the wrapper's own mutators throw.
        /// </summary>
        public static BaseOpeningContourList ReadOnly(BaseOpeningContourList collection)
        {
            if(collection==null)
                throw new ArgumentNullException("collection");
            return new ReadOnlyListImpl(collection._data);
        }


        /// <summary>
        /// Removes only the first matching element and does nothing when none matches.
        /// </summary>
        public void Remove(BaseOpeningContour value)
        {
            int i=IndexOf(value);
            if(i>=0)
                RemoveAt(i);
        }


        void IList.Remove(object value)
        {
            Remove((BaseOpeningContour)value);
        }


        /// <summary>
        /// Count is decremented first, so n is the index of the old last slot. For Count 5 and
        /// index 1, n becomes 4, items 2..4 shift to 1..3, and slot 4 is cleared so it holds no
        /// stale reference.
        /// </summary>
        public virtual void RemoveAt(int index)
        {
            if(index<0)
                throw new ArgumentOutOfRangeException("index",index,"index is less than zero");
            if(index>=_data.Count)
                throw new ArgumentOutOfRangeException("index",index,"index is equal or greater than count");
            Data data=_data;
            int n;
            BaseOpeningContour[] array;
            n=--data.Count;
            array=_data.Items;
            if(index<n)
                Array.Copy(array,index+1,array,index,n-index);
            array[n]=null;
        }


        /// <summary>
        /// For Count 10, index 2 and count 3: Count drops to 7, items 5..9 move to 2..6, then slots
        /// 7..9 are cleared.
        /// </summary>
        public virtual void RemoveRange(int index,int count)
        {
            if(index<0)
                throw new ArgumentOutOfRangeException("index",index,"index is less than zero");
            if(count<0)
                throw new ArgumentOutOfRangeException("count",count,"count is less than zero");
            if(index+count>_data.Count)
                throw new ArgumentException("index and count do not denote a valid range of elements");
            if(count==0)
                return;
            _data.Count-=count;
            if(index<_data.Count)
                Array.Copy(_data.Items,index+count,_data.Items,index,_data.Count-index);
            Array.Clear(_data.Items,_data.Count,count);
        }


        public virtual void Reverse()
        {
            if(_data.Count>1)
                Array.Reverse(_data.Items,0,_data.Count);
        }


        /// <summary>
        /// Only the given range is reversed; ranges of zero or one element are left as they are.
        /// </summary>
        public virtual void Reverse(int index,int count)
        {
            if(index<0)
                throw new ArgumentOutOfRangeException("index",index,"index is less than zero");
            if(count<0)
                throw new ArgumentOutOfRangeException("count",count,"count is less than zero");
            if(index+count>_data.Count)
                throw new ArgumentException("index and count do not denote a valid range of elements");
            if(count>1 && _data.Count>1)
                Array.Reverse(_data.Items,index,count);
        }


        /// <summary>
        /// Without a comparer, Array.Sort relies on the elements' own IComparable and throws
        /// InvalidOperationException if they don't provide it.
        /// </summary>
        public virtual void Sort()
        {
            if(_data.Count>1)
                Array.Sort(_data.Items,0,_data.Count);
        }


        public virtual void Sort(IComparer comparer)
        {
            if(_data.Count>1)
                Array.Sort(_data.Items,0,_data.Count,comparer);
        }


        public virtual void Sort(int index,int count,IComparer comparer)
        {
            if(index<0)
                throw new ArgumentOutOfRangeException("index",index,"index is less than zero");
            if(count<0)
                throw new ArgumentOutOfRangeException("count",count,"count is less than zero");
            if(index+count>_data.Count)
                throw new ArgumentException("index and count do not denote a valid range of elements");
            if(count>1 && _data.Count>1)
                Array.Sort(_data.Items,index,count,comparer);
        }


        /// <summary>
        /// Returns a new array sized exactly to Count, holding the same element references.
        /// </summary>
        public BaseOpeningContour[] ToArray()
        {
            BaseOpeningContour[] array;
            array=new BaseOpeningContour[_data.Count];
            Array.Copy(_data.Items,array,_data.Count);
            return array;
        }


        public virtual void TrimToSize()
        {
            _data.SetCapacity(_data.Count);
        }

        #endregion

        #region Private methods

        /// <summary>
        /// Shared by the copy constructors and both AddRange overloads. With IsUnique set, each
        /// incoming item is checked against the list and against the earlier incoming items before
        /// anything is copied, so a duplicate throws and leaves the list untouched. Growth then
        /// happens once for the whole batch.
        /// </summary>
        private void AddRangeImpl(BaseOpeningContour[] collection,int collectionCount)
        {
            if(collectionCount==0)
                return;
            if(_data.IsUnique)
            {
                for(int i=0;i<collectionCount;i++)
                {
                    UniqueCheckImpl(collection[i]);
                    for(int j=0;j<i;j++)
                        if(collection[i]==collection[j])
                            throw new NotSupportedException("Unique list can't contains equal elements");
                }
            }
            if(_data.Count+collectionCount>_data.Items.Length)
                _data.EnsureMinimumCapacity(_data.Count+collectionCount);
            Array.Copy(collection,0,_data.Items,_data.Count,collectionCount);
            _data.Count+=collectionCount;
        }


        /// <summary>
        /// Scans from the last item down to index 1. IndexOf returns the first match, so a match
        /// below i means an earlier equal item. For [A, B, A], i = 2 finds A at 0 and throws.
        /// </summary>
        private void UniqueCheckImpl()
        {
            BaseOpeningContour[] items=_data.Items;
            for(int i=_data.Count-1;i>0;i--)
            {
                if(IndexOf(items[i])<i)
                    throw new InvalidOperationException("Unique check fail");
            }
        }


        /// <summary>
        /// Throws when the value is already present, including a second null.
        /// </summary>
        private void UniqueCheckImpl(BaseOpeningContour value)
        {
            if(IndexOf(value)>=0)
                throw new NotSupportedException("Unique list can't contains equal elements");
        }


        /// <summary>
        /// Lets a value stay at its own position. A unique list holds at most one match, so the
        /// first match found is the only one.
        /// </summary>
        private void UniqueCheckImpl(BaseOpeningContour value,int ignoredIndex)
        {
            int i=IndexOf(value);
            if(i>=0 && i!=ignoredIndex)
                throw new NotSupportedException("Unique list can't contains equal elements");
        }
        #endregion

        #region Enumerator

        /// <summary>
        /// Walks the shared Data starting from index -1, so MoveNext must be called before Current.
        /// </summary>
        [Serializable]
        private sealed class Enumerator : IBaseOpeningContourEnumerator, IEnumerator
        {

            private readonly Data _data;
            /// <summary>
            /// Count at creation or at the last Reset; a different live count makes MoveNext throw.
            /// Replacing an element through the indexer keeps the count, so that change is not
            /// detected.
            /// </summary>
            private int _count;
            private int _index;


            internal Enumerator(Data data)
            {
                _data=data;
                _count=data.Count;
                _index=-1;
            }


            public BaseOpeningContour Current
            {
                get
                {
                    // Checks against the live count, so Current throws once MoveNext has passed
                    // the last item.
                    if(_index<0 || _index>=_data.Count)
                        throw new InvalidOperationException("Out of range");
                    return _data.Items[_index];
                }
            }


            object IEnumerator.Current
            {get{ return Current; }}


            public bool MoveNext()
            {
                if(_count!=_data.Count)
                    throw new InvalidOperationException("The collection changed during enumeration");
                // Pre-increments, so the first call moves from -1 to 0.
                return (++_index)<_count;
            }


            /// <summary>
            /// Takes a fresh count snapshot, so enumeration can restart after the list has changed.
            /// </summary>
            public void Reset()
            {
                _count=_data.Count;
                _index=-1;
            }
        }
        #endregion

        #region ReadOnly list implementation

        /// <summary>
        /// Read-only view over a shared Data. Every virtual mutator throws NotSupportedException,
        /// while reads, IndexOf, CopyTo and ToArray go to the base code. Remove throws when it
        /// finds a match, because it calls the overridden RemoveAt.
        /// </summary>
        private sealed class ReadOnlyListImpl : BaseOpeningContourList
        {
            public ReadOnlyListImpl(Data data)
                : base(data)
            {
            }


            public override int Capacity
            {
                get{ return base.Capacity; }
                set{ throw new NotSupportedException("This instance is read only"); }
            }


            public override bool IsFixedSize
            {get{return true;}}


            public override bool IsReadOnly
            {get{return true;}}


            public override bool IsUnique
            {
                get{ return base.IsUnique; }
                set{ throw new NotSupportedException("This instance is read only"); }
            }


            public override BaseOpeningContour this[int index]
            {
                get{ return base[index]; }
                set{ throw new NotSupportedException("This instance is read only"); }
            }


            public override int Add(BaseOpeningContour value)
            {
                throw new NotSupportedException("This instance is read only");
            }


            public override void AddRange(BaseOpeningContourList collection)
            {
                throw new NotSupportedException("This instance is read only");
            }


            public override void AddRange(BaseOpeningContour[] array)
            {
                throw new NotSupportedException("This instance is read only");
            }


            public override void Clear()
            {
                throw new NotSupportedException("This instance is read only");
            }


            /// <summary>
            /// The base Clone copies the items into a new Data, so the cloned wrapper no longer
            /// follows the original source list.
            /// </summary>
            public override object Clone()
            {
                return new ReadOnlyListImpl(((BaseOpeningContourList)base.Clone())._data);
            }


            public override void Insert(int index,BaseOpeningContour value)
            {
                throw new NotSupportedException("This instance is read only");
            }


            public override void RemoveAt(int index)
            {
                throw new NotSupportedException("This instance is read only");
            }


            public override void RemoveRange(int index,int count)
            {
                throw new NotSupportedException("This instance is read only");
            }


            public override void Reverse()
            {
                throw new NotSupportedException("This instance is read only");
            }


            public override void Reverse(int index,int count)
            {
                throw new NotSupportedException("This instance is read only");
            }


            public override void Sort()
            {
                throw new NotSupportedException("This instance is read only");
            }


            public override void Sort(IComparer comparer)
            {
                throw new NotSupportedException("This instance is read only");
            }


            public override void Sort(int index,int count,IComparer comparer)
            {
                throw new NotSupportedException("This instance is read only");
            }


            public override void TrimToSize()
            {
                throw new NotSupportedException("This instance is read only");
            }
        }
        #endregion
    }
}
