namespace Brivelin.CyMath.Collections;

using System;
using System.Collections;

using NineRays.Obfuscator;

/// A list of double.
[Serializable]
public class DoubleList : IdoubleList, IdoubleCollection, IList, ICollection, IEnumerable, ICloneable
{
    private const int defaultCapacity = 16;
#pragma warning disable
    [NotObfuscate]
    private readonly Data _data;
#pragma warning restore
    /// <summary>
    /// Shares the given Data rather than copying it, so the read-only wrapper sees every later
    /// change made through the list it wraps.
    /// </summary>
    private DoubleList(Data l)
    {
        this._data = l;
    }

    /// Initializes a new instance of the DoubleList class that is empty and has the default initial capacity.
    public DoubleList()
    {
        this._data = new();
        // The default capacity is 16, so the first 16 Add calls never reallocate.
        this._data.Items = new double[defaultCapacity];
    }

    /// Initializes a new instance of the DoubleList class that is empty and has the specified initial capacity.
    /// <param string="capacity">The number of elements that the new list can initially store.</param>
    public DoubleList(int capacity)
    {
        if (capacity < 0)
            throw new ArgumentOutOfRangeException(nameof(capacity), capacity, null);
        this._data = new();
        // A capacity of zero is allowed; the first Add then grows the array to the default
        // capacity of 16.
        this._data.Items = new double[capacity];
    }

    /// Initializes a new instance of the DoubleList class that contains elements copied from the specified DoubleList and has sufficient capacity to accommodate the number of elements copied.
    /// The DoubleList whose elements are copied to the new list.
    public DoubleList(DoubleList collection)
    {
        if (collection == null)
            throw new ArgumentNullException(nameof(collection));
        this._data = new();
        this._data.Items = new double[collection.Count];
        // Goes through AddRange, so a zero-length source returns early and leaves an empty array
        // of exact size.
        this.AddRange(collection._data.Items, collection.Count);
    }

    /// Initializes a new instance of the DoubleList class that contains elements copied from the specified double[] and has sufficient capacity to accommodate the number of elements copied.
    /// <param string="array">The double[] whose elements are copied to the new list.</param>
    public DoubleList(double[] array)
    {
        if (array == null)
            throw new ArgumentNullException(nameof(array));
        this._data = new();
        this._data.Items = new double[array.Length];
        this.AddRange(array, array.Length);
    }

    /// Gets or sets the number of elements that the IDoubleList can contain.
    /// Exceptions: the value passed in while setting is less than the number of elements.
    public virtual int Capacity
    {
        get => this._data.Items.Length;
        set
        {
            // Shrinking below Count would drop live elements, so that is rejected; a value equal
            // to Count trims the spare slots.
            if (value < this._data.Count)
                throw new ArgumentOutOfRangeException(nameof(value), value, nameof(value));
            this._data.Resize(value);
        }
    }

    /// Gets the number of elements contained in the IDoubleList.
    public int Count => this._data.Count;
    /// Gets a value indicating whether the collection has a fixed size.
    public virtual bool IsFixedSize => false;
    /// Gets a value indicating whether the collection is read-only.
    public virtual bool IsReadOnly => false;
    /// Gets a value indicating whether access to the DoubleList is synchronized (thread safe).
    public bool IsSynchronized => false;

    /// Gets or sets whether the IDoubleList contains unique elements only.
    /// Any insertions of duplicate values will be rejected in unique mode.
    /// In unique mode, no duplicates are allowed in the DoubleList. 
    /// InvalidOperationException is thrown if unique mode is being set while there are duplicates in the DoubleList.
    public virtual bool IsUnique
    {
        get => this._data.IsUnique;
        set
        {
            // Setting the current value again does nothing, which avoids a needless duplicate
            // scan.
            if (value == this._data.IsUnique) return;
            // The whole list is scanned before the flag is set, so a failed check leaves the list
            // in non-unique mode.
            if (value) this.CheckDuplicate();
            this._data.IsUnique = value;
        }
    }

    /// Gets or sets the element at the specified index.
    /// <param string="index">The zero-based index of the element to get or set.</param>
    public virtual double this[int index]
    {
        get
        {
            if (index < 0)
                throw new ArgumentOutOfRangeException(nameof(index), index, null);
            if (index >= this._data.Count)
                throw new ArgumentOutOfRangeException(nameof(index), index, null);
            return this._data.Items[index];
        }
        set
        {
            if (index < 0)
                throw new ArgumentOutOfRangeException(nameof(index), index, null);
            if (index >= this._data.Count)
                throw new ArgumentOutOfRangeException(nameof(index), index, null);
            // Passing the index lets the element be set again to the value it already holds
            // without being treated as a duplicate.
            if (this._data.IsUnique) this.CheckDuplicate(value, index);
            this._data.Items[index] = value;
        }
    }

    /// <summary>
    /// A null or non-double value fails on the unboxing cast before any bounds check runs.
    /// </summary>
    object IList.this[int index] { get => this[index]; set => this[index] = (double)value; }

    /// Gets an object that can be used to synchronize access to the DoubleList.
    public object SyncRoot => this._data;

    /// Adds an object to the end of the DoubleList.
    /// The double to be added to the end of the DoubleList. The value can be empty.
    /// In unique mode, no duplicates are allowed in the DoubleList. Whenever an element has a duplicate already in the DoubleList, the element will be rejected.
    public virtual int Add(double value)
    {
        // The duplicate check comes first, so a rejected value leaves Count and capacity
        // unchanged.
        if (this._data.IsUnique) this.CheckDuplicate(value);
        int index = this._data.Count;
        // Grows only when full; EnsureCapacity doubles, so a list with 16 slots grows to 32 on its
        // 17th Add.
        if (index == this._data.Items.Length) this._data.EnsureCapacity(index + 1);
        this._data.Items[index] = value;
        // Post-increment returns the index the value was stored at, which is the old Count.
        return this._data.Count++;
    }
    int IList.Add(object value) => this.Add((double)value);

    /// Adds all elements of a DoubleList at the end of the DoubleList.
    /// The DoubleList whose elements are to be added to the end of the DoubleList.
    /// In unique mode, no duplicates are allowed in the DoubleList. Whenever an element has a duplicate already in the list, that element will be rejected.
    public virtual void AddRange(DoubleList collection)
    {
        if (collection == null)
            throw new ArgumentNullException(nameof(collection));
        this.AddRange(collection._data.Items, collection.Count);
    }

    /// Adds all elements of a double[] at the end of the DoubleList.
    /// The double[] whose elements are to be added to the end of the DoubleList.
    /// In unique mode, no duplicates are allowed in the DoubleList. Whenever an element has a duplicate already in the list, that element will be rejected.
    public virtual void AddRange(double[] array)
    {
        if (array == null)
            throw new ArgumentNullException(nameof(array));
        this.AddRange(array, array.Length);
    }

    /// Searches the entire sorted DoubleList for an element using the IComparer interface and returns the zero-based index of the element.
    /// The object to search for.
    /// The IComparer to be used in the search. If it is null, the object implements IComparable interface is used. Otherwise, an exception is thrown.
    public int BinarySearch(double value, IComparer comparer)
    {
        // Only the first Count slots are searched, so spare capacity never affects the result; a
        // miss returns the bitwise complement of the insertion point.
        return Array.BinarySearch(this._data.Items, 0, this._data.Count, value, comparer);
    }

    /// Searches a range of elements in the sorted DoubleList for an element using the IComparer interface and returns the zero-based index of the element.
    /// <param string="index">The zero-based starting index of the range to search.</param>
    /// <param string="count">The length of the range to search.</param>
    /// <param string="value">The object to search for.</param>
    /// <param string="comparer">The IComparer to be used in the search. If it is null, the object implements IComparable interface is used. Otherwise, an exception is thrown.</param>
    public int BinarySearch(int index, int count, double value, IComparer comparer)
    {
        if (index < 0)
            throw new ArgumentOutOfRangeException(nameof(index), index, null);
        if (count < 0)
            throw new ArgumentOutOfRangeException(nameof(count), count, null);
        // The range must end within Count, not within capacity: with Count 5, index 3 and count 2
        // pass, while index 3 and count 3 fail.
        if (index + count > this._data.Count)
            throw new ArgumentException(nameof(count));
        return Array.BinarySearch(this._data.Items, index, count, value, comparer);

    }

    /// Removes all elements from the DoubleList.
    public virtual void Clear()
    {
        if (this._data.Count == 0) return;
        // Zeroes only the used slots, since slots at or past Count are already zero; the capacity
        // is kept.
        Array.Clear(this._data.Items, 0, this._data.Count);
        this._data.Count = 0;
    }

    /// Creates a shallow copy of the DoubleList.
    public virtual object Clone()
    {
        DoubleList dup = new(this._data.Count);
        Array.Copy(this._data.Items, 0, dup._data.Items, 0, this._data.Count);
        dup._data.Count = this._data.Count;
        // The unique flag is copied, so the clone rejects duplicates the same way the source does.
        dup._data.IsUnique = this._data.IsUnique;
        return dup;
    }

    /// Returns true if the value exists in the list.
    /// The object to be checked.
    public bool Contains(double value) => this.IndexOf(value) >= 0;
    bool IList.Contains(object value) => this.Contains((double)value);

    /// Copies the entire DoubleList to a one-dimensional array.
    /// The destination of the elements copied from DoubleList. The value cannot be null.
    public void CopyTo(double[] array)
    {
        ((ICollection)this).CopyTo(array, 0);
    }

    /// Copies the entire DoubleList to a one-dimensional array, starting at the specified index of the target array.
    /// The destination of the elements copied from DoubleList. The value cannot be null.
    /// The index of destination where the copy begins.
    public void CopyTo(double[] array, int arrayIndex)
    {
        ((ICollection)this).CopyTo(array, arrayIndex);
    }
    void ICollection.CopyTo(Array array, int arrayIndex)
    {
        // Validation runs before copying, so a bad target or index throws before anything is
        // written.
        this._data.CheckTargetArray(array, arrayIndex);
        Array.Copy(this._data.Items, 0, array, arrayIndex, this._data.Count);
    }

    /// Returns an enumerator that iterates through the DoubleList
    public IdoubleEnumerator GetEnumerator()
    {
        return new Enumerator(this._data);
    }
    /// <summary>
    /// The cast works because Enumerator also implements IEnumerator.
    /// </summary>
    IEnumerator IEnumerable.GetEnumerator() => (IEnumerator)this.GetEnumerator();

    /// Searches for the specified Object and returns the zero-based index of the first occurrence within the entire DoubleList.
    /// The  double to locate in the DoubleList.
    public int IndexOf(double value)
    {
        int i, j = this._data.Count;
        double[] items = this._data.Items;
        // Uses ==, so NaN is never found and 0.0 matches -0.0; in unique mode several NaN values
        // can therefore be stored.
        for (i = 0; i < j; i++) if (value == items[i]) return i;
        return -1;
    }
    int IList.IndexOf(object value) => this.IndexOf((double)value);

    /// Inserts an element into the DoubleList at the specified index.
    /// <param string="index">The zero-based index at which value should be inserted.</param>
    /// <param string="value">The object to insert. The value can be empty.</param>
    /// In unique mode, no duplicates are allowed in the DoubleList. Whenever an element has a duplicate already in the list, it will be rejected.
    public virtual void Insert(int index, double value)
    {
        int count = this._data.Count;
        if (index < 0)
            throw new ArgumentOutOfRangeException(nameof(index), index, null);
        // Index equal to Count is allowed and appends at the end.
        if (index > count)
            throw new ArgumentOutOfRangeException(nameof(index), index, null);
        // In unique mode the duplicate check runs before the growth and the shift, so a rejected
        // insert leaves the list unchanged.
        if (this._data.IsUnique) this.CheckDuplicate(value);
        if (count == this._data.Items.Length)
            this._data.EnsureCapacity(count + 1);
        if (index < count)
        {
            // Shifts the tail up by one slot; this needs the capacity made in the step above.
            Array.Copy(this._data.Items, index, this._data.Items, index + 1, count - index);
        }
        this._data.Items[index] = value;
        this._data.Count++;
    }
    void IList.Insert(int index, object value) => this.Insert(index, (double)value);

    /// Returns a read-only wrapper for the specified DoubleList.
    /// The DoubleList to wrap.
    public static DoubleList ReadOnly(DoubleList collection)
    {
        if (collection == null)
            throw new ArgumentNullException(nameof(collection));
        // The wrapper shares Data with the source, so it reflects later changes to the source
        // while rejecting changes made through itself.
        return new ReadOnlyDoubleList(collection._data);
    }

    /// Removes the first occurrence of a specific object from the DoubleList.
    /// The object been removed from the DoubleList.
    public void Remove(double value)
    {
        int index = this.IndexOf(value);
        if (index >= 0)
            this.RemoveAt(index);
    }
    void IList.Remove(object value) => this.Remove((double)value);

    /// Removes the element at the specified index of the DoubleList.
    /// The zero-based index of the element to remove.
    public virtual void RemoveAt(int index)
    {
        if (index < 0)
            throw new ArgumentOutOfRangeException(nameof(index), index, null);
        if (index >= this._data.Count)
            throw new ArgumentOutOfRangeException(nameof(index), index, null);
        // Count is decremented first, so after the shift it indexes the last slot, which now holds
        // a stale copy.
        int count = --this._data.Count;
        double[] items = this._data.Items;
        if (index < count)
        {
            Array.Copy(items, index + 1, items, index, count - index);
        }
        // Clears the vacated last slot so spare slots stay zero, as Clear and RemoveRange also
        // keep them.
        items[count] = 0;
    }

    /// Removes a range of elements from the DoubleList.
    /// <param string="index">The zero-based starting index of the range of elements to remove.</param>
    /// <param string="count">The number of elements to remove.</param>
    public virtual void RemoveRange(int index, int count)
    {
        if (index < 0)
            throw new ArgumentOutOfRangeException(nameof(index), index, null);
        if (count < 0)
            throw new ArgumentOutOfRangeException(nameof(count), count, null);
        if (index + count > this._data.Count)
            throw new ArgumentException(nameof(count));
        if (count == 0) return;

        // Count is reduced before the shift, so Count minus index is the number of elements after
        // the removed range.
        this._data.Count -= count;
        if (index < this._data.Count)
        {
            Array.Copy(this._data.Items, index + count, this._data.Items, index, this._data.Count - index);
        }
        // Zeroes the count slots left behind at the end of the list.
        Array.Clear(this._data.Items, this._data.Count, count);
    }

    /// Reverses the order of the elements in the DoubleList.
    public virtual void Reverse()
    {
        if (this._data.Count > 1)
            Array.Reverse(this._data.Items, 0, this._data.Count);
    }

    /// Reverses the order of the elements in the specified range.
    /// <param string="index">The zero-based starting index of the range to reverse.</param>
    /// <param string="count">The number of elements in the range to reverse.</param>
    public virtual void Reverse(int index, int count)
    {
        if (index < 0)
            throw new ArgumentOutOfRangeException(nameof(index), index, null);
        if (count < 0)
            throw new ArgumentOutOfRangeException(nameof(count), count, null);
        if (index + count > this._data.Count)
            throw new ArgumentException(nameof(count));
        // Ranges of zero or one element are already in order, so no call is made.
        if (count > 1 && this._data.Count > 1)
            Array.Reverse(this._data.Items, index, count);
    }

    /// Sorts the elements in the entire DoubleList using the default comparer.
    public virtual void Sort()
    {
        if (this._data.Count > 1)
            Array.Sort(this._data.Items, 0, this._data.Count);
    }

    /// Sorts the elements in the entire DoubleList using the specified comparer.
    /// The IComparer to use when comparing elements. If comparer is null, default comparer that implements IComparer interface is used. Otherwise, an exception is thrown.
    public virtual void Sort(IComparer comparer)
    {
        if (this._data.Count > 1)
            Array.Sort(this._data.Items, 0, this._data.Count, comparer);
    }

    /// Sort the elements in a range of elements in DoubleList using the specified comparer.
    /// <param string="index">The zero-based starting index of the range to sort.</param>
    /// <param string="count">The length of the range to sort.</param>
    /// <param string="comparer">The IComparer to use when comparing elements. If comparer is null, default comparer that implements IComparer interface is used. Otherwise, an exception is thrown.</param>
    public virtual void Sort(int index, int count, IComparer comparer)
    {
        if (index < 0)
            throw new ArgumentOutOfRangeException(nameof(index), index, null);
        if (count < 0)
            throw new ArgumentOutOfRangeException(nameof(count), count, null);
        if (index + count > this._data.Count)
            throw new ArgumentException(nameof(count));
        if (count > 1 && this._data.Count > 1)
            Array.Sort(this._data.Items, index, count, comparer);
    }

    /// Copies the elements of the DoubleList to a new double array.
    public double[] ToArray()
    {
        double[] array = new double[this._data.Count];
        Array.Copy(this._data.Items, array, this._data.Count);
        return array;
    }

    /// Sets the capacity to the actual number of elements in the DoubleList.
    public virtual void TrimToSize()
    {
        // Resize with zero allocates the default 16 slots, so trimming an empty list does not give
        // a zero-length array.
        this._data.Resize(this._data.Count);
    }
    /// <summary>
    /// Removes the later-scanned partner of the first pair found within tolerance. The scan
    /// restarts on each call, so removing all n duplicates costs about n cubed comparisons.
    /// </summary>
    private bool RemoveOneDuplicate(double tolerance)
    {
        for (int i1 = 0; i1 < this.Count; i1++)
        {
            for (int i2 = 0; i2 < this.Count; i2++)
            {
                if (i2 == i1) continue;
                // The pair test is symmetric, so each pair is compared twice; the value kept is
                // the first one of the pair found by i1.
                if (Util.NearEqual(this[i1], this[i2], tolerance))
                {
                    this.RemoveAt(i2);
                    return true;
                }
            }
        }
        return false;
    }
    public void RemoveDuplicates(double tolerance)
    {
        // Caps the number of passes at 10000, so a list with more near-duplicates than that keeps
        // the rest.
        int count = 10000;
        while (this.RemoveOneDuplicate(tolerance))
        {
            count--;
            if (count <= 0) break;
        }
    }
    private void AddRange(double[] collection, int collectionCount)
    {
        if (collectionCount == 0) return;
        // Every input is checked before any copy, so a rejected range adds nothing. Each input is
        // compared with the existing items and with the inputs before it.
        if (this._data.IsUnique) for (int i = 0; i < collectionCount; i++)
        {
            this.CheckDuplicate(collection[i]);
            for (int j = 0; j < i; j++) if (collection[j] == collection[i]) throw new NotSupportedException("Adding duplicates to a DoublePoints set unique.");
        }
        // Grows once for the whole range instead of once per element.
        if (this._data.Count + collectionCount > this._data.Items.Length)
            this._data.EnsureCapacity(this._data.Count + collectionCount);
        Array.Copy(collection, 0, this._data.Items, this._data.Count, collectionCount);
        this._data.Count += collectionCount;
    }

    /// Assume unique Data is set true. Check if there is deplicates in the data.
    private void CheckDuplicate()
    {
        double[] items = this._data.Items;
        // An earlier index of the same value shows a duplicate. Stopping at i > 0 skips the first
        // slot, which has nothing before it.
        for (int i = this._data.Count - 1; i > 0; i--)
            if (this.IndexOf(items[i]) < i)
                throw new InvalidOperationException("There is duplicate before adding sets to uniques.");
    }

    /// Assume unique Data is set true. Check if the value is already in the array.
    private void CheckDuplicate(double value)
    {
        if (this.IndexOf(value) >= 0) throw new NotSupportedException("Adding duplicates to a DoublePoints set unique.");
    }

    /// Assume unique Data is set true. Check if the value is already in the array at identified index.
    private void CheckDuplicate(double value, int index)
    {
        var vindex = this.IndexOf(value);
        if (vindex >= 0)
        {
            if (vindex != index) throw new NotSupportedException("Adding duplicates to a DoublePoints set unique.");
        }
    }
    [Serializable]
    [NotObfuscate]
    private sealed class Data
    {
        [NotObfuscate]
        public const int DefaultCapacity = DoubleList.defaultCapacity;
        [NotObfuscate]
        public double[] Items;
        [NotObfuscate]
        public int Count;
        [NotObfuscate]
        public bool IsUnique;
        public Data()
        {

        }
        public void CheckTargetArray(Array array, int arrayIndex)
        {
            if (array == null) throw new ArgumentNullException(nameof(array));
            if (array.Rank > 1) throw new ArgumentException(null, nameof(array));
            // Allows copying an empty list to index 0 of an empty array, which the arrayIndex >=
            // Length check would otherwise reject.
            if (arrayIndex == 0 && this.Count == 0) return;
            if (arrayIndex < 0) throw new ArgumentOutOfRangeException(nameof(arrayIndex), arrayIndex, null);
            if (arrayIndex >= array.Length) throw new ArgumentException(null, nameof(arrayIndex));
            if (this.Count > array.Length - arrayIndex)
            {
                throw new ArgumentException(null, nameof(array));
            }
        }

        public void EnsureCapacity(int capacity)
        {
            // Growth doubles the length, or starts at 16 from an empty array; when the request is
            // larger, it is used instead, so with 16 slots a request for 40 gives 40.
            int num = (this.Items.Length == 0) ? DefaultCapacity : (this.Items.Length * 2);
            if (num < capacity) num = capacity;
            this.Resize(num);
        }
        public void Resize(int size)
        {
            if (size == this.Items.Length) return;
            if (size == 0)
            {
                // A zero size never gives an empty array; the default capacity is used instead, so
                // the doubling in EnsureCapacity never starts from zero.
                this.Items = new double[DefaultCapacity];
                return;
            }
            double[] newItems = new double[size];
            // Only the first Count elements are copied; the other slots are zero.
            Array.Copy(this.Items, newItems, this.Count);
            this.Items = newItems;
        }
    }

    [Serializable]
    private sealed class Enumerator : IdoubleEnumerator, IEnumerator
    {
        private readonly Data _data;
        private int _count;
        private int _index;
        internal Enumerator(Data l)
        {
            this._data = l;
            // Count is taken when the enumerator is created; MoveNext throws if it has changed. A
            // change that keeps the count, such as setting an element, is not detected.
            this._count = l.Count;
            this._index = -1;
        }
        public double Current
        {
            get
            {
                if ((this._index < 0) || (this._index >= this._data.Count))
                    throw new InvalidOperationException("missing current item Enumerator");
                return this._data.Items[this._index];
            }
        }
        object IEnumerator.Current => this.Current;
        public bool MoveNext()
        {
            if (this._count != this._data.Count)
                throw new InvalidOperationException("Collection has been modified.");
            // The index moves past Count on the last call, so Current then throws.
            return (++this._index < this._count);
        }
        public void Reset()
        {
            this._count = this._data.Count;
            this._index = -1;
        }
    }


    /// Read-only implementation of the DoubleList class.
    private sealed class ReadOnlyDoubleList(Data data) : DoubleList(data)
    {
        public override int Capacity
        {
            get => base.Capacity;
            set => throw new NotSupportedException("Modification is not permitted in read only mode.");
        }

        public override bool IsFixedSize => true;
        public override bool IsReadOnly => true;
        public override bool IsUnique { get => base.IsUnique; set => throw new NotSupportedException("Modification is not permitted in read only mode."); }
        public override double this[int index] { get => base[index]; set => throw new NotSupportedException("Modification is not permitted in read only mode."); }

        public override int Add(double value)
        {
            throw new NotSupportedException("Modification is not permitted in read only mode.");
        }

        public override void AddRange(DoubleList collection)
        {
            throw new NotSupportedException("Modification is not permitted in read only mode.");
        }

        public override void AddRange(double[] array)
        {
            throw new NotSupportedException("Modification is not permitted in read only mode.");
        }

        public override void Clear()
        {
            throw new NotSupportedException("Modification is not permitted in read only mode.");
        }

        public override object Clone()
        {
            // The clone gets its own Data, so it does not follow later changes to the source as
            // this wrapper does.
            return new ReadOnlyDoubleList(((DoubleList)base.Clone())._data);
        }

        public override void Insert(int index, double value)
        {
            throw new NotSupportedException("Modification is not permitted in read only mode.");
        }

        public override void RemoveAt(int index)
        {
            throw new NotSupportedException("Modification is not permitted in read only mode.");
        }

        public override void RemoveRange(int index, int count)
        {
            throw new NotSupportedException("Modification is not permitted in read only mode.");
        }

        public override void Reverse()
        {
            throw new NotSupportedException("Modification is not permitted in read only mode.");
        }

        public override void Reverse(int index, int count)
        {
            throw new NotSupportedException("Modification is not permitted in read only mode.");
        }

        public override void Sort()
        {
            throw new NotSupportedException("Modification is not permitted in read only mode.");
        }

        public override void Sort(IComparer comparer)
        {
            throw new NotSupportedException("Modification is not permitted in read only mode.");
        }

        public override void Sort(int index, int count, IComparer comparer)
        {
            throw new NotSupportedException("Modification is not permitted in read only mode.");
        }

        public override void TrimToSize()
        {
            throw new NotSupportedException("Modification is not permitted in read only mode.");
        }
    }

}
