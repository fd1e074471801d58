/*
 * Keeps a growable, array-backed list of IDisplayList references that can optionally refuse
 * duplicates, compared by reference identity. All state lives in the nested Data object: Items
 * holds the slots, Count marks how many slots from the start are in use, and IsUnique turns on the
 * duplicate checks done by the Validate overloads. Adding and replacing members check ranges,
 * validate when unique, grow through EnsureCapacity, then shift with Array.Copy and update Count,
 * so a rejected call leaves the list unchanged. Enumerators and the read-only wrapper returned by
 * ReadOnly hold the same Data instance, so they see later changes to the list they came from. The
 * wrapper overrides each virtual mutator to throw NotSupportedException.
 */
namespace Brivelin.MeltaBex.Collections
{
  using System;
  using System.Collections;

  using Brivelin.MeltaBex.Public;
  using Brivelin.PrilaZo;
  using A;

  /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="DisplayListList"]/*' />
  [Serializable]
  public class DisplayListList : IDisplayListList, IDisplayListCollection, IList, ICollection, IEnumerable, ICloneable
  {
    /// <summary>
    /// Holds the whole state of a list in one object so the list, its enumerators and its read-only
    /// wrapper can share it; Items.Length is the capacity, and only the first Count slots are
    /// meaningful, the rest being kept null by the removal methods.
    /// </summary>
    [NineRays.Obfuscator.NotObfuscate]
    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Data"]/*' />
    [Serializable]
    sealed class Data
    {
      /// <summary>
      /// Initial slot count for the default constructor and the size EnsureCapacity jumps to when
      /// the array is empty.
      /// </summary>
      [NineRays.Obfuscator.NotObfuscate]
      /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Data"]/Field[@name="DefaultCapacity" and @proto="const int DefaultCapacity = 16"]/*' />
      public const Int32 DefaultCapacity = 16;
      /// <summary>
      /// Backing array; it is replaced rather than resized whenever capacity changes, so a
      /// reference taken before a growth still points at the old array.
      /// </summary>
      [NineRays.Obfuscator.NotObfuscate]
      /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Data"]/Field[@name="Items" and @proto="public IDisplayList[] Items"]/*' />
      public IDisplayList[] Items;
      /// <summary>
      /// Number of slots in use from index 0; it is also the only value enumerators compare to
      /// detect a change.
      /// </summary>
      [NineRays.Obfuscator.NotObfuscate]
      /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Data"]/Field[@name="Count" and @proto="public Int32 Count"]/*' />
      public Int32 Count;
      /// <summary>
      /// When true, additions and replacements are checked by reference against the current items
      /// and rejected if already present.
      /// </summary>
      [NineRays.Obfuscator.NotObfuscate]
      /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Data"]/Field[@name="IsUnique" and @proto="public Boolean IsUnique"]/*' />
      public Boolean IsUnique;

      /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Data"]/Constructor[@name="Constructor" and @proto="public Data ()"]/*' />
      public Data()
      {
      }

      /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Data"]/Method[@name="Copy" and @proto="public virtual void Copy (Array array, Int32 index)"]/*' />
      public void Copy(Array array, Int32 index)
      {
        // Only validates a target for ICollection.CopyTo, which performs the copy itself
        // afterwards; it rejects null and multidimensional arrays and an index or length that
        // cannot hold Count items.
        if (array == null)
        {
          throw new BaseArgumentNullException ("array");
        }
        if (array.Rank > 1)
        {
          throw new ArgumentException (LN.GetTextFrom (Resource.ResourceManager, "Exception__MultiDimensionalArrayIsNotSupported"), "array");
        }
        // An empty list copied to index 0 must succeed even into a zero-length array, which the
        // index >= array.Length check below would otherwise reject.
        if ((index == 0) && (Count == 0))
        {
          // Сипользуем Copy, но ничего не копируем.
          return;
        }
        if (index < 0)
        {
          throw new BaseArgumentOutOfRangeException ("index", index, LN.GetTextFrom (Resource.ResourceManager, "Exception__NegativeValue"));
        }
        if (index >= array.Length)
        {
          throw new ArgumentException (LN.GetTextFrom (Resource.ResourceManager, "Exception__InvalidArrayIndex"), "index");
        }
        // Example: an array of length 10 with index 7 leaves 3 slots, so a Count of 4 throws while
        // a Count of 3 fits.
        if (Count > (array.Length - index))
        {
          throw new ArgumentException (LN.GetTextFrom (Resource.ResourceManager, "Exception__NotEnoughSpaceInArray"), "array");
        }
      }

      /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Data"]/Method[@name="EnsureCapacity" and @proto="public void EnsureCapacity (Int32 size)"]/*' />
      public void EnsureCapacity(Int32 size)
      {
        // Grows geometrically: an empty array goes to 16 slots and otherwise doubles, unless the
        // request is larger. Example: length 16 and size 17 give 32, while length 16 and size 56
        // (an AddRange of 40 onto 16 items) give 56 because doubling falls short.
        Int32 capacity = (Items.Length == 0) ? DefaultCapacity : Items.Length * 2;
        if (capacity < size)
        {
          capacity = size;
        }
        SetCapacity (capacity);
      }

      /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Data"]/Method[@name="SetCapacity" and @proto="public void SetCapacity (Int32 capacity)"]/*' />
      public void SetCapacity(Int32 capacity)
      {
        // Callers keep capacity at least Count: the Capacity setter checks it and TrimToSize
        // passes Count itself, so the copy below never loses items.
        if (capacity == Items.Length)
        {
          return;
        }
        // A zero request, reachable only when Count is zero through the Capacity setter or
        // TrimToSize, gives a fresh 16-slot array instead of an empty one.
        if (capacity == 0)
        {
          Items = new IDisplayList[16];
          return;
        }
        IDisplayList[] newItems = new IDisplayList[capacity];
        // Only the first Count references are carried over; the remaining new slots start null.
        Array.Copy (Items, newItems, Count);
        Items = newItems;
      }
    }

    /// <summary>
    /// Walks the shared Data by index and remembers Count when created or reset; MoveNext throws
    /// once Count differs from that snapshot, while Current reads the live array, so it reflects
    /// replacements made through the indexer.
    /// </summary>
    [Serializable]
    sealed class Enumerator : IDisplayListEnumerator, IEnumerator
    {
      readonly Data _data;
      Int32 _count;
      Int32 _index;

      /// <summary>
      /// Starts before the first item, so Current throws until MoveNext has been called.
      /// </summary>
      internal Enumerator(Data DL)
      {
        _data = DL;
        _count = DL.Count;
        _index = -1;
      }

      /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Enumerator"]/Property[@name="Current" and @proto="public IDisplayList Current {get;}"]/*' />
      public IDisplayList Current
      {
        get
        {
          // Checks against the live Count, so once MoveNext has returned false (index equal to
          // Count) Current throws.
          if ((_index < 0) || (_index >= _data.Count))
          {
            throw new InvalidOperationException (LN.GetTextFrom (Resource.ResourceManager, "Exception__EnumeratorIsNotBeingPositioned"));
          }
          return _data.Items[_index];
        }
      }

      /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Enumerator"]/Method[@name="MoveNext" and @proto="public Boolean MoveNext ()"]/*' />
      public Boolean MoveNext()
      {
        // The check runs before advancing, so a change to Count made after the last item was read
        // is still reported on the next call.
        if (_count != _data.Count)
        {
          throw new InvalidOperationException (LN.GetTextFrom (Resource.ResourceManager, "Exception__EnumeratorVersionChanged"));
        }
        // Pre-increment: from -1 the first call moves to index 0; with 3 items the fourth call
        // moves to 3 and returns false.
        return (++_index < _count);
      }

      /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Enumerator"]/Method[@name="Reset" and @proto="public void Reset ()"]/*' />
      public void Reset()
      {
        // Takes a new Count snapshot, so an enumerator can be reused after the list changed,
        // starting again before the first item.
        _count = _data.Count;
        _index = -1;
      }

      #region IEnumerator Members

      /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Enumerator"]/Property[@name="IEnumerator.Current" and @proto="object IEnumerator.Current {get;}"]/*' />
      Object IEnumerator.Current
      {
        get
        {
          return Current;
        }
      }

      #endregion
    }

    /// <summary>
    /// Shared state; a read-only wrapper built by ReadOnly points at this same instance.
    /// </summary>
    [NineRays.Obfuscator.NotObfuscate]
    private readonly Data _data;

    /// <summary>
    /// Wraps existing Data without copying it; the nested read-only type uses it to view another
    /// list's state.
    /// </summary>
    private DisplayListList(Data DL)
    {
      _data = DL;
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="DefaultConstructor" and @proto="public DisplayListList ()"]/*' />
    public DisplayListList()
    {
      // Starts with DefaultCapacity slots so the first 16 Adds need no growth.
      _data = new Data();
      _data.Items = new IDisplayList[Data.DefaultCapacity];
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="CapacityConstructor" and @proto="public DisplayListList (Int32 capacity)"]/*' />
    public DisplayListList(Int32 capacity)
    {
      // A capacity of zero is allowed and leaves an empty array; the first Add then grows it to 16
      // slots via EnsureCapacity.
      if (capacity < 0)
      {
        throw new BaseArgumentOutOfRangeException ("capacity", capacity, LN.GetTextFrom (Resource.ResourceManager, "Exception__NegativeValue"));
      }
      _data = new Data();
      _data.Items = new IDisplayList[capacity];
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="ArrayConstructor" and @proto="public DisplayListList (DisplayListList collection)"]/*' />
    public DisplayListList(DisplayListList collection)
    {
      // Copies only the references in use and sizes the array to exactly that count; IsUnique is
      // not carried over, so the new list starts without duplicate checks and AddRange copies
      // without validating.
      if (collection == null)
      {
        throw new BaseArgumentNullException ("collection");
      }
      _data = new Data();
      _data.Items = new IDisplayList[collection.Count];
      AddRange (collection._data.Items, collection.Count);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="ArrayConstructor" and @proto="public DisplayListList (IDisplayList[] array)"]/*' />
    public DisplayListList(IDisplayList[] array)
    {
      if (array == null)
      {
        throw new BaseArgumentNullException ("array");
      }
      _data = new Data();
      // Sized to the array length, so an empty array gives a zero-capacity list; duplicates in the
      // input are accepted because IsUnique starts false.
      _data.Items = new IDisplayList[array.Length];
      AddRange (array, array.Length);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Property" and @proto="public virtual Int32 Capacity {get;set;}"]/*' />
    public virtual Int32 Capacity
    {
      get
      {
        // Capacity is the backing array length, not the number of items.
        return _data.Items.Length;
      }
      set
      {
        // Shrinking below Count would drop items, so it throws; a value equal to the current
        // length does nothing in SetCapacity.
        if (value < _data.Count)
        {
          throw new BaseArgumentOutOfRangeException ("value", value, "Capacity cannot be less than size.");
        }
        _data.SetCapacity (value);
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Property" and @proto="public Int32 Count {get;}"]/*' />
    public Int32 Count
    {
      get
      {
        return _data.Count;
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Property" and @proto="public virtual Boolean IsFixedSize {get;}"]/*' />
    public virtual Boolean IsFixedSize
    {
      get
      {
        // Always false here; the read-only subclass overrides this and IsReadOnly to report true.
        return false;
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Property" and @proto="public virtual Boolean IsReadOnly {get;}"]/*' />
    public virtual Boolean IsReadOnly
    {
      get
      {
        return false;
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Property" and @proto="public Boolean IsSynchronized {get;}"]/*' />
    public Boolean IsSynchronized
    {
      get
      {
        // The list itself takes no locks; callers that share it across threads must synchronize on
        // SyncRoot themselves.
        return false;
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Property" and @proto="public virtual Boolean IsUnique {get;set;}"]/*' />
    public virtual Boolean IsUnique
    {
      get
      {
        return _data.IsUnique;
      }
      set
      {
        // Setting the current value again is a no-op, so turning uniqueness on twice does not
        // rescan.
        if (value == _data.IsUnique)
        {
          return;
        }
        if (value)
        {
          // Existing items are checked before the flag changes, so when a duplicate is found the
          // exception leaves IsUnique false.
          Validate();
        }
        _data.IsUnique = value;
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Indexer" and @proto="public virtual IDisplayList this [Int32 index] {get;set;}"]/*' />
    public virtual IDisplayList this[Int32 index]
    {
      get
      {
        // Bounds are checked against Count, not capacity, so unused slots cannot be read.
        if (index < 0)
        {
          throw new BaseArgumentOutOfRangeException ("index", index, LN.GetTextFrom (Resource.ResourceManager, "Exception__NegativeValue"));
        }
        if (index >= _data.Count)
        {
          throw new BaseArgumentOutOfRangeException ("index", index, LN.GetTextFrom (Resource.ResourceManager, "Exception__IndexMoreThanSize"));
        }
        return _data.Items[index];
      }
      set
      {
        if (index < 0)
        {
          throw new BaseArgumentOutOfRangeException ("index", index, LN.GetTextFrom (Resource.ResourceManager, "Exception__NegativeValue"));
        }
        if (index >= _data.Count)
        {
          throw new BaseArgumentOutOfRangeException ("index", index, LN.GetTextFrom (Resource.ResourceManager, "Exception__IndexMoreThanSize"));
        }
        // A value may be written back to its own slot; only a copy at another index is rejected.
        if (_data.IsUnique)
        {
          Validate (value, index);
        }
        _data.Items[index] = value;
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Indexer" and @proto="object IList.this [Int32 index] {get;set;}"]/*' />
    Object IList.this[Int32 index]
    {
      get
      {
        return this[index];
      }
      set
      {
        // The cast throws InvalidCastException for a non-null value that is not an IDisplayList,
        // while null passes through.
        this[index] = (IDisplayList)value;
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Property" and @proto="public Object SyncRoot {get;}"]/*' />
    public object SyncRoot
    {
      get
      {
        // Returns the shared Data, so the list and any read-only wrapper over it expose the same
        // lock object.
        return _data;
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public virtual Int32 Add (IDisplayList value)"]/*' />
    public virtual Int32 Add(IDisplayList value)
    {
      // Validation runs before any write, so a rejected duplicate leaves the list untouched.
      if (_data.IsUnique)
      {
        Validate (value);
      }
      Int32 j = _data.Count;
      // Grows only when full; EnsureCapacity with j + 1 doubles the array or starts it at 16
      // slots.
      if (j == _data.Items.Length)
      {
        _data.EnsureCapacity (j + 1);
      }
      _data.Items[j] = value;
      // Post-increment returns the new item's index: with Count 3 the value lands in slot 3, 3 is
      // returned and Count becomes 4.
      return _data.Count++;
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="Int32 IList.Add (Object value)"]/*' />
    Int32 IList.Add(Object value)
    {
      return Add ((IDisplayList)value);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public virtual void AddRange (DisplayListList collection)"]/*' />
    public virtual void AddRange(DisplayListList collection)
    {
      if (collection == null)
      {
        throw new BaseArgumentNullException ("collection");
      }
      // Reads the other list's backing array directly, limited to its Count so unused slots are
      // not copied.
      AddRange (collection._data.Items, collection.Count);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public virtual void AddRange (IDisplayList[] array)"]/*' />
    public virtual void AddRange(IDisplayList[] array)
    {
      if (array == null)
      {
        throw new BaseArgumentNullException ("array");
      }
      AddRange (array, array.Length);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public Int32 BinarySearch (IDisplayList value, System.Collections.IComparer comparer)"]/*' />
    public Int32 BinarySearch(IDisplayList value, IComparer comparer)
    {
      // The first Count items must already be sorted by the same comparer; Array.BinarySearch
      // returns the index of a match or the bitwise complement of the insertion point, for example
      // -3 meaning insert at 2.
      return Array.BinarySearch (_data.Items, 0, _data.Count, value, comparer);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public Int32 BinarySearch (Int32 index, Int32 count, IDisplayList value, System.Collections.IComparer comparer)"]/*' />
    public Int32 BinarySearch(Int32 index, Int32 count, IDisplayList value, IComparer comparer)
    {
      if (index < 0)
      {
        throw new BaseArgumentOutOfRangeException ("index", index, LN.GetTextFrom (Resource.ResourceManager, "Exception__NegativeValue"));
      }
      if (count < 0)
      {
        throw new BaseArgumentOutOfRangeException ("count", count, LN.GetTextFrom (Resource.ResourceManager, "Exception__NegativeValue"));
      }
      // The range must end within Count: with Count 5, index 3 and count 3 reach 6 and throw.
      if ((index + count) > _data.Count)
      {
        throw new ArgumentException (LN.GetTextFrom (Resource.ResourceManager, "Exception__TheStartIndexAndTheCountMustRefer"));
      }
      return Array.BinarySearch (_data.Items, index, count, value, comparer);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public virtual void Clear ()"]/*' />
    public virtual void Clear()
    {
      if (_data.Count == 0)
      {
        return;
      }
      // Nulls only the used slots so their references are released; capacity is kept.
      Array.Clear (_data.Items, 0, _data.Count);
      _data.Count = 0;
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public virtual Object Clone ()"]/*' />
    public virtual Object Clone()
    {
      // Builds an independent list whose capacity equals Count (zero for an empty list), holding
      // the same item references and keeping the uniqueness flag; the items themselves are not
      // cloned.
      DisplayListList c = new DisplayListList (_data.Count);
      Array.Copy (_data.Items, 0, c._data.Items, 0, _data.Count);
      c._data.Count = _data.Count;
      c._data.IsUnique = _data.IsUnique;
      return c;
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public Boolean Contains (IDisplayList value)"]/*' />
    public Boolean Contains(IDisplayList value)
    {
      // Uses the identity comparison in IndexOf, so an equal but distinct object is not found.
      return (IndexOf (value) >= 0);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="Boolean IList.Contains (Object value)"]/*' />
    Boolean IList.Contains(Object value)
    {
      return Contains ((IDisplayList)value);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public void CopyTo (IDisplayList[] array)"]/*' />
    public void CopyTo(IDisplayList[] array)
    {
      (this as ICollection).CopyTo (array, 0);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public void CopyTo (IDisplayList[] array, Int32 arrayIndex)"]/*' />
    public void CopyTo(IDisplayList[] array, Int32 arrayIndex)
    {
      (this as ICollection).CopyTo (array, arrayIndex);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="void ICollection.CopyTo (Array array, Int32 arrayIndex)"]/*' />
    void ICollection.CopyTo(Array array, Int32 arrayIndex)
    {
      // Validation comes first, so Data.Copy throws on a bad target before Array.Copy moves
      // anything.
      _data.Copy (array, arrayIndex);
      Array.Copy (_data.Items, 0, array, arrayIndex, _data.Count);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public IDisplayListEnumerator GetEnumerator ()"]/*' />
    public IDisplayListEnumerator GetEnumerator()
    {
      // The enumerator shares _data rather than a snapshot of the items.
      return new Enumerator (_data);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="System.Collections.IEnumerator IEnumerable.GetEnumerator ()"]/*' />
    IEnumerator IEnumerable.GetEnumerator()
    {
      return (IEnumerator)this.GetEnumerator();
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public Int32 IndexOf (IDisplayList value)"]/*' />
    public Int32 IndexOf(IDisplayList value)
    {
      Int32 count = _data.Count;
      IDisplayList[] array = _data.Items;
      // Null is searched for separately so that null entries stored in the list are found like any
      // item.
      if (value == null)
      {
        for (Int32 i = 0; i < count; i++)
        {
          if (array[i] == null)
          {
            return i;
          }
        }
        return -1;
      }
      for (Int32 i = 0; i < count; i++)
      {
        // Identity comparison, not Equals; the first matching slot is returned, which the
        // parameterless Validate relies on.
        if (System.Object.ReferenceEquals (value, array[i]))
        {
          return i;
        }
      }
      return -1;
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="Int32 IList.IndexOf (Object value)"]/*' />
    Int32 IList.IndexOf(Object value)
    {
      return IndexOf ((IDisplayList)value);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public virtual void Insert (Int32 index, IDisplayList value)"]/*' />
    public virtual void Insert(Int32 index, IDisplayList value)
    {
      Int32 count = _data.Count;
      if (index < 0)
      {
        throw new BaseArgumentOutOfRangeException ("index", index, LN.GetTextFrom (Resource.ResourceManager, "Exception__NegativeValue"));
      }
      // An index equal to Count appends; anything larger throws even when capacity would have
      // room.
      if (index > count)
      {
        throw new BaseArgumentOutOfRangeException ("index", index, "Index must be less than Capacity.");
      }
      // The duplicate check runs before growing or shifting, so a rejection leaves the list as it
      // was.
      if (_data.IsUnique)
      {
        Validate (value);
      }
      if (count == _data.Items.Length)
      {
        _data.EnsureCapacity (count + 1);
      }
      if (index < count)
      {
        // Shifts the tail one slot right, and Array.Copy handles the overlap. Example: with Count
        // 3 and index 1, slots 1..2 move to 2..3, then slot 1 is written.
        Array.Copy (_data.Items, index, _data.Items, index + 1, count - index);
      }
      _data.Items[index] = value;
      _data.Count++;
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="void IList.Insert (Int32 index, Object value)"]/*' />
    void IList.Insert(Int32 index, Object value)
    {
      Insert (index, (IDisplayList)value);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public static DisplayListList ReadOnly (DisplayListList collection)"]/*' />
    public static DisplayListList ReadOnly(DisplayListList collection)
    {
      if (collection == null)
      {
        throw new BaseArgumentNullException ("collection");
      }
      // The wrapper shares the collection's Data, so later changes to the original show through
      // it, while its own mutators throw.
      return new ReadOnlyDisplayListList (collection._data);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public void Remove (IDisplayList value)"]/*' />
    public void Remove(IDisplayList value)
    {
      // Removes only the first occurrence and does nothing when the value is absent; on a
      // read-only wrapper a present value reaches the overridden RemoveAt and throws, while an
      // absent one returns quietly.
      Int32 index = IndexOf (value);
      if (index >= 0)
      {
        RemoveAt (index);
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="void IList.Remove (Object value)"]/*' />
    void IList.Remove(Object value)
    {
      Remove ((IDisplayList)value);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public virtual void RemoveAt (Int32 index)"]/*' />
    public virtual void RemoveAt(Int32 index)
    {
      if (index < 0)
      {
        throw new BaseArgumentOutOfRangeException ("index", index, LN.GetTextFrom (Resource.ResourceManager, "Exception__NegativeValue"));
      }
      if (index >= _data.Count)
      {
        throw new BaseArgumentOutOfRangeException ("index", index, LN.GetTextFrom (Resource.ResourceManager, "Exception__IndexMoreThanSize"));
      }
      // Count drops first, so j is the old last index. Example: Count 5 and index 1 give j 4;
      // slots 2..4 move to 1..3 and slot 4 is nulled.
      Int32 j = --_data.Count;
      IDisplayList[] items = _data.Items;
      if (index < j)
      {
        Array.Copy (items, index + 1, items, index, j - index);
      }
      // Clears the vacated last slot so the list no longer holds that reference.
      items[j] = null;
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public virtual void RemoveRange (Int32 index, Int32 count)"]/*' />
    public virtual void RemoveRange(Int32 index, Int32 count)
    {
      if (index < 0)
      {
        throw new BaseArgumentOutOfRangeException ("index", index, LN.GetTextFrom (Resource.ResourceManager, "Exception__NegativeValue"));
      }
      if (count < 0)
      {
        throw new BaseArgumentOutOfRangeException ("count", count, LN.GetTextFrom (Resource.ResourceManager, "Exception__NegativeValue"));
      }
      if ((index + count) > _data.Count)
      {
        throw new ArgumentException (LN.GetTextFrom (Resource.ResourceManager, "Exception__TheStartIndexAndTheCountMustRefer"));
      }
      // A zero count returns before Count or the array is touched.
      if (count == 0)
      {
        return;
      }
      // Example: Count 10, index 2 and count 3 set Count to 7, move slots 5..9 down to 2..6, then
      // null slots 7..9.
      _data.Count -= count;
      // When the removed range was the tail, nothing needs to move and only the clearing below
      // runs.
      if (index < _data.Count)
      {
        Array.Copy (_data.Items, index + count, _data.Items, index, _data.Count - index);
      }
      Array.Clear (_data.Items, _data.Count, count);
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public virtual void Reverse ()"]/*' />
    public virtual void Reverse()
    {
      // Fewer than two items need no reordering.
      if (_data.Count > 1)
      {
        Array.Reverse (_data.Items, 0, _data.Count);
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public virtual void Reverse (Int32 index, Int32 count)"]/*' />
    public virtual void Reverse(Int32 index, Int32 count)
    {
      if (index < 0)
      {
        throw new BaseArgumentOutOfRangeException ("index", index, LN.GetTextFrom (Resource.ResourceManager, "Exception__NegativeValue"));
      }
      if (count < 0)
      {
        throw new BaseArgumentOutOfRangeException ("count", count, LN.GetTextFrom (Resource.ResourceManager, "Exception__NegativeValue"));
      }
      if ((index + count) > _data.Count)
      {
        throw new ArgumentException (LN.GetTextFrom (Resource.ResourceManager, "Exception__TheStartIndexAndTheCountMustRefer"));
      }
      // A range of zero or one item is skipped; whenever count > 1 passes the range check, Count
      // is also above 1.
      if ((count > 1) && (_data.Count > 1))
      {
        Array.Reverse (_data.Items, index, count);
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public virtual void Sort ()"]/*' />
    public virtual void Sort()
    {
      if (_data.Count > 1)
      {
        // Uses the default comparer for IDisplayList, so items must be comparable by it, otherwise
        // Array.Sort throws InvalidOperationException; the sort is not stable, so equal items may
        // change order.
        Array.Sort<IDisplayList> (_data.Items, 0, _data.Count);
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public virtual void Sort (System.Collections.IComparer comparer)"]/*' />
    public virtual void Sort(IComparer comparer)
    {
      if (_data.Count > 1)
      {
        // A null comparer makes Array.Sort fall back to each item's IComparable implementation.
        Array.Sort (_data.Items, 0, _data.Count, comparer);
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public virtual void Sort (Int32 index, Int32 count, System.Collections.IComparer comparer)"]/*' />
    public virtual void Sort(Int32 index, Int32 count, IComparer comparer)
    {
      if (index < 0)
      {
        throw new BaseArgumentOutOfRangeException ("index", index, LN.GetTextFrom (Resource.ResourceManager, "Exception__NegativeValue"));
      }
      if (count < 0)
      {
        throw new BaseArgumentOutOfRangeException ("count", count, LN.GetTextFrom (Resource.ResourceManager, "Exception__NegativeValue"));
      }
      if ((index + count) > _data.Count)
      {
        throw new ArgumentException (LN.GetTextFrom (Resource.ResourceManager, "Exception__TheStartIndexAndTheCountMustRefer"));
      }
      if ((count > 1) && (_data.Count > 1))
      {
        Array.Sort (_data.Items, index, count, comparer);
      }
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public IDisplayList [] ToArray ()"]/*' />
    public IDisplayList[] ToArray()
    {
      // The result is exactly Count long and holds the same references; later changes to the list
      // do not affect it.
      IDisplayList[] array = new IDisplayList[_data.Count];
      Array.Copy (_data.Items, array, _data.Count);
      return array;
    }

    /// <include file='Documentation/Collections/DisplayListList.doc.xml' path='/DisplayListList/Class[@name="Method" and @proto="public virtual void TrimToSize ()"]/*' />
    public virtual void TrimToSize()
    {
      // Shrinks the array to Count; an empty list ends with 16 slots through the zero case in
      // SetCapacity, not with zero.
      _data.SetCapacity (_data.Count);
    }

    // Private members.

    void AddRange(IDisplayList[] array, Int32 count)
    {
      // Shared by the public AddRange overloads and the copy constructors; count lets a caller
      // pass a list's backing array and copy only its used slots.
      if (count == 0)
      {
        return;
      }
      // With uniqueness on, every incoming item is checked against the current items and against
      // the earlier incoming items before anything is copied, so any duplicate leaves the list
      // unchanged; the nested scan takes on the order of count squared comparisons.
      if (_data.IsUnique)
      {
        for (Int32 i = 0; i < count; i++)
        {
          Validate (array[i]);
          for (Int32 j = 0; j < i; j++)
          {
            // Example: incoming [a, b, a] passes the per-item check when a is not already in the
            // list, but at i 2 the inner loop finds a at j 0 and throws.
            if (System.Object.ReferenceEquals (array[i], array[j]))
            {
              throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__ItemShouldBeUnique"));
            }
          }
        }
      }
      // A single growth sized for the whole batch, instead of repeated doubling.
      if ((_data.Count + count) > _data.Items.Length)
      {
        _data.EnsureCapacity (_data.Count + count);
      }
      Array.Copy (array, 0, _data.Items, _data.Count, count);
      _data.Count += count;
    }

    /// <summary>
    /// Used when uniqueness is turned on. Scanning from the end, an item whose first occurrence
    /// (from IndexOf) is before its own index has a duplicate; index 0 needs no check. Example: for
    /// [a, b, a], i 2 finds a at 0 and throws.
    /// </summary>
    void Validate()
    {
      IDisplayList[] array = _data.Items;
      for (Int32 i = _data.Count - 1; i > 0; i--)
      {
        if (IndexOf (array[i]) < i)
        {
          throw new InvalidOperationException (LN.GetTextFrom (Resource.ResourceManager, "Exception__NotUnique"));
        }
      }
    }

    /// <summary>
    /// Rejects a value already in the list; because IndexOf also matches null, a unique list holds
    /// at most one null.
    /// </summary>
    void Validate(IDisplayList value)
    {
      if (IndexOf (value) >= 0)
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__ItemShouldBeUnique"));
      }
    }

    /// <summary>
    /// Like the one-argument check, but a match at index is allowed because that slot is being
    /// overwritten.
    /// </summary>
    void Validate(IDisplayList value, Int32 index)
    {
      Int32 i = IndexOf (value);
      if ((i >= 0) && (i != index))
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__ItemShouldBeUnique"));
      }
    }

    /// <summary>
    /// Read-only view over another list's Data: reads go to the base members, and each virtual
    /// mutator is overridden to throw NotSupportedException. Non-virtual members such as IndexOf,
    /// CopyTo, ToArray and GetEnumerator still work, and the explicit IList members route to the
    /// overridden methods.
    /// </summary>
    sealed class ReadOnlyDisplayListList : DisplayListList
    {
      /// <summary>
      /// Passes the Data straight to the base constructor, so no items are copied.
      /// </summary>
      public ReadOnlyDisplayListList(Data DL) : base(DL)
      {
      }

      public override Int32 Capacity
      {
        get
        {
          return base.Capacity;
        }
        set
        {
          throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
        }
      }

      public override Boolean IsFixedSize
      {
        get
        {
          // Reports true because no size change is possible through this wrapper, even though the
          // underlying list may still grow.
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

      public override Boolean IsUnique
      {
        get
        {
          return base.IsUnique;
        }
        set
        {
          throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
        }
      }

      public override IDisplayList this[Int32 index]
      {
        get
        {
          return base[index];
        }
        set
        {
          throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
        }
      }

      public override Int32 Add(IDisplayList value)
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
      }

      public override void AddRange(DisplayListList collection)
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
      }

      public override void AddRange(IDisplayList[] array)
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
      }

      public override void Clear()
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
      }

      public override Object Clone()
      {
        // base.Clone builds a separate ordinary list whose Data is then wrapped, so the clone is
        // read-only and no longer follows the original.
        return new ReadOnlyDisplayListList (((DisplayListList)base.Clone())._data);
      }

      public override void Insert(Int32 index, IDisplayList value)
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
      }

      public override void RemoveAt(Int32 index)
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
      }

      public override void RemoveRange(Int32 index, Int32 count)
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
      }

      public override void Reverse()
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
      }

      public override void Reverse(Int32 index, Int32 count)
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
      }

      public override void Sort()
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
      }

      public override void Sort(IComparer comparer)
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
      }

      public override void Sort(Int32 index, Int32 count, IComparer comparer)
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
      }

      public override void TrimToSize()
      {
        throw new NotSupportedException (LN.GetTextFrom (Resource.ResourceManager, "Exception__CannotModifyDisplayListCollection"));
      }
    }
  }
}
