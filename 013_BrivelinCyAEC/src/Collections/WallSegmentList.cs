/*
 * A growable list of WallSegment items keeps its backing array, live count and uniqueness flag in
 * one Data object, and only the first Count slots hold live items. Add and Insert grow the array
 * through Data.IncreaseCapacity, and bulk adds from the constructors and AddRange all go through
 * Update. When IsUnique is on, every write path first calls one of the Check overloads, which
 * search with IndexOf. Enumerators and read-only wrappers get the same Data instance, so they see
 * later changes made through this list. The untyped IList members cast their argument to
 * WallSegment and forward to the typed members.
 */
using System;
using System.Collections;
using NineRays.Obfuscator;
namespace Brivelin.CyAEC.Collections
{
  [Serializable]
  public partial class WallSegmentList : IWallSegmentList, IList, ICloneable
  {
    /// <summary>
    /// Holds the backing array, live count and uniqueness flag; it is shared with enumerators and
    /// read-only wrappers created from this list, and it is also returned as SyncRoot.
    /// </summary>
    [NotObfuscate]
    readonly Data _data;

    /// <summary>
    /// Adopts an existing Data without copying, so the new list and its source work on the same
    /// items; ReadOnlyList builds its view through this constructor.
    /// </summary>
    WallSegmentList  (Data L)
    {
      _data = L;
    }

    public WallSegmentList()
    {
      _data = new Data();
      // Starts with 16 slots, the same as Data.DEFAULT_CAPACITY, so the first 16 adds need no
      // reallocation.
      _data.Items = new Brivelin.CyAEC.Elements.Wall.WallSegment[16];
    }

    public WallSegmentList(Int32 capacity)
    {
      // A capacity of zero is allowed: the empty array grows to 16 slots on the first Add, through
      // IncreaseCapacity.
      if (capacity < 0)
        throw new ArgumentOutOfRangeException(KEYWORD_STRING.CAPACITY,capacity,KEYWORD_STRING.MUST_BE_NONNEGATIVE_VALUE);

      _data = new Data();
      _data.Items = new Brivelin.CyAEC.Elements.Wall.WallSegment[capacity];
    }

    public WallSegmentList(WallSegmentList collection)
    {
      if (collection == null)
        throw new ArgumentNullException("collection");

      // The new list's IsUnique is still false here, so Update copies every item, duplicates
      // included, without running checks.
      _data = new Data();
      _data.Items = new Brivelin.CyAEC.Elements.Wall.WallSegment[collection.Count];
      // Copies only the source's first Count items, and the array is sized to exactly that, so
      // Update never has to grow it.
      Update(collection._data.Items,collection.Count);
    }

    public WallSegmentList(Brivelin.CyAEC.Elements.Wall.WallSegment[] array)
    {
      if (array == null)
        throw new ArgumentNullException("array");

      _data = new Data();
      _data.Items = new Brivelin.CyAEC.Elements.Wall.WallSegment[array.Length];
      Update(array,array.Length);
    }
    public virtual Int32 Capacity
    {
      get{  return _data.Items.Length;}
      set
      {
        // A value below Count would drop live items; a value equal to Count is allowed and has the
        // same effect as TrimToSize.
        if (value < _data.Count)
          throw new ArgumentOutOfRangeException("value",value,"NOT LESS THAN COUNT");
        _data.SetCapacity(value);
      }
    }

    public Int32 Count
    {
      get{  return _data.Count;}
    }

    public virtual bool IsFixedSize
    {
      get{  return false;}
    }

    public virtual bool IsReadOnly
    {
      get{  return false;}
    }
    public Boolean IsSynchronized
    {
      get{  return false;}
    }

    public virtual bool IsUnique
    {
      get{  return _data.IsUnique;}
      set
      {
        if (value == _data.IsUnique)
          return;

        // Only switching the flag on validates, by scanning the current items for duplicates; if
        // Check throws, the flag stays false. Switching it off never fails.
        if (value == true)
          Check();

        _data.IsUnique = value;
      }
    }

    public virtual Brivelin.CyAEC.Elements.Wall.WallSegment this[Int32 index]
    {
      get
      {
        if (index < 0)
          throw new ArgumentOutOfRangeException("index",index,KEYWORD_STRING.MUST_BE_NONNEGATIVE_VALUE);
        if (index >= _data.Count)
          throw new ArgumentOutOfRangeException("index",index,KEYWORD_STRING.INVALID_IF_INCLUDED);
        return _data.Items[index];
      }
      set
      {
        if (index < 0)
          throw new ArgumentOutOfRangeException("index",index,KEYWORD_STRING.MUST_BE_NONNEGATIVE_VALUE);
        if (index >= _data.Count)
          throw new ArgumentOutOfRangeException("index",index,KEYWORD_STRING.INVALID_IF_INCLUDED);
        // The index-aware Check lets a value be written back into its own slot without counting as
        // a duplicate.
        if (_data.IsUnique)
          Check(value,index);

        _data.Items[index] = value;
      }
    }

    Object IList.this[Int32 index]
    {
      get{  return this[index];}
      // The cast throws InvalidCastException for an object that is not a WallSegment; null passes
      // through.
      set{  this[index] = (Brivelin.CyAEC.Elements.Wall.WallSegment)value;}
    }

    public Object SyncRoot
    {
      // Returns the shared Data, so a read-only wrapper made by ReadOnly reports the same sync
      // object as this list.
      get{  return _data;}
    }
    public virtual Int32 Add(Brivelin.CyAEC.Elements.Wall.WallSegment value)
    {
      if (_data.IsUnique == true)
        Check(value);

      Int32 count = _data.Count;
      // The array grows only when it is full. With 16 items in 16 slots, for example, it doubles
      // to 32 before the new item goes into slot 16.
      if (count == _data.Items.Length)
        _data.IncreaseCapacity(count + 1);

      _data.Items[count] = value;
      // The post-increment returns the old count, which is the index where value was just stored.
      return _data.Count++;
    }

    Int32 IList.Add(Object value)
    {  return Add((Brivelin.CyAEC.Elements.Wall.WallSegment)value);}
    public virtual void AddRange(WallSegmentList collection)
    {
      if (collection == null)
        throw new ArgumentNullException("collection");

      // Items are appended after the current ones. With IsUnique set, Update checks the whole
      // batch before copying anything, so a failed check leaves the list unchanged.
      Update(collection._data.Items,collection.Count);
    }

    public virtual void AddRange(Brivelin.CyAEC.Elements.Wall.WallSegment[] array)
    {
      if (array == null)
        throw new ArgumentNullException("array");

      Update(array,array.Length);
    }

    /// <summary>
    /// Searches only the live range. The result is meaningful only if the items are sorted with the
    /// same comparer, and a negative result is the bitwise complement of the insertion point, as
    /// Array.BinarySearch defines.
    /// </summary>
    public Int32 BinarySearch(Brivelin.CyAEC.Elements.Wall.WallSegment value, IComparer comparer)
    {
      return Array.BinarySearch(_data.Items,0,_data.Count,value,comparer);
    }

    public Int32 BinarySearch(Int32 index, Int32 count, Brivelin.CyAEC.Elements.Wall.WallSegment value, IComparer comparer)
    {
      if (index < 0)
        throw new ArgumentOutOfRangeException("index",index,KEYWORD_STRING.MUST_BE_NONNEGATIVE_VALUE);
      if (count < 0)
        throw new ArgumentOutOfRangeException("count",count,KEYWORD_STRING.MUST_BE_NONNEGATIVE_VALUE);
      // For example, with 5 items, index 3 and count 3 would reach slot 6, so that range is
      // rejected.
      if (index+count > _data.Count)
        throw new ArgumentException("INVALID_OFFSET_LENGTH");

      return Array.BinarySearch(_data.Items,index,count,value,comparer);
    }
    public virtual void Clear()
    {
      if (_data.Count == 0)
        return;

      // Clearing the used slots drops the references to the removed segments; the backing array
      // and its capacity stay as they are.
      Array.Clear(_data.Items,0,_data.Count);
      _data.Count = 0;
    }

    public virtual Object Clone()
    {
      // Copies element references only, so both lists share the same WallSegment objects; Copy
      // clones each element instead.
      WallSegmentList L = new WallSegmentList(_data.Count);
      Array.Copy(_data.Items,0,L._data.Items,0,_data.Count);
      L._data.Count = _data.Count;
      L._data.IsUnique = _data.IsUnique;
      return L;
    }

    public Boolean Contains(Brivelin.CyAEC.Elements.Wall.WallSegment value)
    {
      return IndexOf(value) >= 0;
    }

    Boolean IList.Contains(Object value)
    {  return Contains((Brivelin.CyAEC.Elements.Wall.WallSegment)value);}
    /// <summary>
    /// Builds an independent list by cloning each non-null element, and null entries stay null; the
    /// new list's IsUnique keeps its default of false.
    /// </summary>
    public WallSegmentList Copy()
    {
      var n = _data.Count;
      var L = new WallSegmentList(n);
      var A = _data.Items;
      var B = L._data.Items;
      for (var i = 0; i < n; ++i)
      {
        var a = A[i];
        if ((object)a != null)
          B[i] = (Brivelin.CyAEC.Elements.Wall.WallSegment)a.Clone();
      }

      L._data.Count = n;
      return L;
    }

    public void CopyTo(Brivelin.CyAEC.Elements.Wall.WallSegment[] array)
    {  ((ICollection)this).CopyTo(array,0);}
    public void CopyTo(Brivelin.CyAEC.Elements.Wall.WallSegment[] array, Int32 arrayIndex)
    {  ((ICollection)this).CopyTo(array,arrayIndex);}
    void ICollection.CopyTo(Array array, Int32 arrayIndex)
    {
      // Rejects null, multidimensional and too-small targets before Array.Copy moves the Count
      // live items.
      _data.VerifyRange(array,arrayIndex);
      Array.Copy(_data.Items,0,array,arrayIndex,_data.Count);
    }
    public IWallSegmentEnumerator GetEnumerator()
    {
      // The enumerator reads the shared Data directly, so it sees in-place changes and detects
      // changes to the count.
      return new Enumerator(_data);
    }

    IEnumerator IEnumerable.GetEnumerator()
    {  return (IEnumerator)GetEnumerator();}
    public Int32 IndexOf(Brivelin.CyAEC.Elements.Wall.WallSegment value)
    {
      Int32 n = _data.Count;
      var A = _data.Items;
      // Null is searched separately with object reference comparison; the loop below uses the ==
      // operator as it applies to WallSegment for non-null values.
      if ((object)value == null)
      {
        for (Int32 i = 0; i < n; ++i)
          if ((object)A[i] == null)
            return i;

        // Returns -1 when the value is absent; Contains, Remove and the Check overloads all test
        // for a non-negative result.
        return -1;
      }

      for (Int32 i = 0; i < n; ++i)
      {
        var a = A[i];
        if (value == a)
          return i;
      }

      return -1;
    }

    Int32 IList.IndexOf(Object value)
    {  return IndexOf((Brivelin.CyAEC.Elements.Wall.WallSegment)value);}
    public virtual void Insert(Int32 index, Brivelin.CyAEC.Elements.Wall.WallSegment value)
    {
      Int32 count = _data.Count;
      if (index < 0)
        throw new ArgumentOutOfRangeException("index",index,KEYWORD_STRING.MUST_BE_NONNEGATIVE_VALUE);
      // An index equal to Count is allowed and appends the item at the end without shifting
      // anything.
      if (index > count)
        throw new ArgumentOutOfRangeException("index",index,"MUST BE NO GREATER THAN COUNT");
      if (_data.IsUnique == true)
        Check(value);

      if (count == _data.Items.Length)
        _data.IncreaseCapacity(count + 1);

      // Shifts the tail right by one to open the slot. With 3 items and index 1, for example, the
      // items in slots 1 and 2 move to slots 2 and 3.
      if (index < count)
        Array.Copy(_data.Items,index,_data.Items,index+1,count-index);

      _data.Items[index] = value;
      _data.Count += 1;
    }

    void IList.Insert(Int32 index, Object value)
    {  Insert(index,(Brivelin.CyAEC.Elements.Wall.WallSegment)value);}
    public static WallSegmentList ReadOnly(WallSegmentList collection)
    {
      if (collection == null)
        throw new ArgumentNullException("collection");
      // The wrapper shares the list's Data, so later changes made through collection show through
      // it, while the wrapper's own mutators throw.
      return new ReadOnlyList(collection._data);
    }

    public void Remove(Brivelin.CyAEC.Elements.Wall.WallSegment value)
    {
      // Only the first occurrence is removed, and a value that is not in the list is ignored
      // without an error.
      Int32 index = IndexOf(value);
      if (index >= 0)
        RemoveAt(index);
    }

    void IList.Remove(Object value)
    {  Remove((Brivelin.CyAEC.Elements.Wall.WallSegment)value);}
    public virtual void RemoveAt(Int32 index)
    {
      if (index < 0)
        throw new ArgumentOutOfRangeException("index",index,KEYWORD_STRING.MUST_BE_NONNEGATIVE_VALUE);
      if (index >= _data.Count)
        throw new ArgumentOutOfRangeException("index",index,KEYWORD_STRING.INVALID_IF_INCLUDED);

      var d = _data;
      // Decrementing Count first makes count both the new length and the index of the last slot,
      // which must be cleared.
      var count = --d.Count;
      var A = _data.Items;
      if (index < count)
        Array.Copy(A,index+1,A,index,count-index);
      // Nulls the vacated last slot so the array no longer holds a second reference to the item
      // that moved down.
      A[count] = null;
    }

    public virtual void RemoveRange(Int32 index, Int32 count)
    {
      if (index < 0)
        throw new ArgumentOutOfRangeException("index",index,KEYWORD_STRING.MUST_BE_NONNEGATIVE_VALUE);
      if (count < 0)
        throw new ArgumentOutOfRangeException("count",count,KEYWORD_STRING.MUST_BE_NONNEGATIVE_VALUE);
      if (index + count > _data.Count)
        throw new ArgumentException("INVALID_OFFSET_LENGTH");
      if (count == 0)
        return;

      // For example, with 6 items, index 1 and count 2, Count becomes 4, the items in slots 3 to 5
      // move to slots 1 to 3, and slots 4 and 5 are cleared.
      _data.Count -= count;
      if (index < _data.Count)
        Array.Copy(_data.Items,index+count,_data.Items,index,_data.Count-index);
      Array.Clear(_data.Items,_data.Count,count);
    }

    public virtual void Reverse()
    {
      if (_data.Count > 1)
        Array.Reverse(_data.Items,0,_data.Count);
    }
    public virtual void Reverse(Int32 index, Int32 count)
    {
      if (index < 0)
        throw new ArgumentOutOfRangeException("index",index,KEYWORD_STRING.MUST_BE_NONNEGATIVE_VALUE);
      if (count < 0)
        throw new ArgumentOutOfRangeException("count",count,KEYWORD_STRING.MUST_BE_NONNEGATIVE_VALUE);
      if (index + count > _data.Count)
        throw new ArgumentException("INVALID_OFFSET_LENGTH");

      if (count > 1 && _data.Count > 1)
        Array.Reverse(_data.Items,index,count);
    }

    /// <summary>
    /// Uses the default comparer of Array.Sort, so the items must implement IComparable, or the
    /// sort throws InvalidOperationException.
    /// </summary>
    public virtual void Sort()
    {
      if (_data.Count > 1)
        Array.Sort(_data.Items,0,_data.Count);
    }

    public virtual void Sort(IComparer comparer)
    {
      if (_data.Count > 1)
        Array.Sort(_data.Items,0,_data.Count,comparer);
    }

    public virtual void Sort(Int32 index, Int32 count, IComparer comparer)
    {
      if (index < 0)
        throw new ArgumentOutOfRangeException("index",index,KEYWORD_STRING.MUST_BE_NONNEGATIVE_VALUE);
      if (count < 0)
        throw new ArgumentOutOfRangeException("count",count,KEYWORD_STRING.MUST_BE_NONNEGATIVE_VALUE);
      if (index + count > _data.Count)
        throw new ArgumentException("INVALID_OFFSET_LENGTH");

      if (count > 1 && _data.Count > 1)
        Array.Sort(_data.Items,index,count,comparer);
    }
    public Brivelin.CyAEC.Elements.Wall.WallSegment[] ToArray()
    {
      var A = new Brivelin.CyAEC.Elements.Wall.WallSegment[_data.Count];
      // Copies just the live items, so the result's length equals Count.
      Array.Copy(_data.Items,A,_data.Count);
      return A;
    }

    /// <summary>
    /// On an empty list, SetCapacity(0) allocates 16 slots rather than an empty array.
    /// </summary>
    public virtual void TrimToSize()
    {  _data.SetCapacity(_data.Count);}
    /// <summary>
    /// This is the shared append path for the constructors and AddRange; it appends the first n
    /// items of array after the live items.
    /// </summary>
    void Update(Brivelin.CyAEC.Elements.Wall.WallSegment[] array, Int32 n)
    {
      if (n == 0)
        return;

      if (_data.IsUnique == true)
      {
        // Each incoming item is checked against items already stored and against the others
        // before it in the same batch.
        for (var i = 0; i < n; ++i)
        {
          Check(array[i]);
          for (var j = 0; j < i; ++j)
            if (array[i] == array[j])
              throw new NotSupportedException(KEYWORD_STRING.CANNOT_ADD_DUPLICATE_ELEMENT_IN_UNIQUE_COLLECTION);
        }
      }

      // Grows once for the whole batch, and IncreaseCapacity picks at least Count + n, so a large
      // batch does not trigger repeated doubling.
      if (_data.Count + n > _data.Items.Length)
        _data.IncreaseCapacity(_data.Count + n);

      Array.Copy(array,0,_data.Items,_data.Count,n);
      _data.Count += n;
    }

    /// <summary>
    /// Scans from the end; IndexOf returns the first match, so an item whose first match lies
    /// before its own slot has an earlier duplicate. For [a, b, a], i = 2 gives IndexOf(a) = 0, and
    /// the check throws. Slot 0 has no earlier slot, so the loop stops at 1.
    /// </summary>
    void Check()
    {
      var A = _data.Items;
      for (Int32 i = _data.Count-1; i > 0; --i)
      {
        if (IndexOf(A[i]) < i)
          throw new InvalidOperationException(KEYWORD_STRING.THE_UNIQUE_REQUIRE_IS_VIOLATED);
      }
    }

    /// <summary>
    /// Used before Add, Insert and each item of Update: any existing occurrence of value, null
    /// included, counts as a duplicate.
    /// </summary>
    void Check(Brivelin.CyAEC.Elements.Wall.WallSegment value)
    {
      if (IndexOf(value) >= 0)
        throw new NotSupportedException(KEYWORD_STRING.CANNOT_ADD_DUPLICATE_ELEMENT_IN_UNIQUE_COLLECTION);
    }

    /// <summary>
    /// Used by the indexer setter: a match is allowed only when it is in the slot being
    /// overwritten.
    /// </summary>
    void Check(Brivelin.CyAEC.Elements.Wall.WallSegment value, Int32 index)
    {
      Int32 n = IndexOf(value);
      if (n >= 0)
      {
        if (n != index)
          throw new NotSupportedException(KEYWORD_STRING.CANNOT_ADD_DUPLICATE_ELEMENT_IN_UNIQUE_COLLECTION);
      }
    }
  }
}
