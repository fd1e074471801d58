/*
 * Stores renderer references in a growable array list that can optionally refuse duplicates. The
 * public list and its enumerators read and write one shared Data object, which holds the backing
 * array, the count of used slots and the uniqueness flag. Mutators check their arguments first,
 * then run the uniqueness checks when the flag is on, then grow the array through
 * Data.EnsureCapacity, and only then shift or copy items. ReadOnly wraps the same Data in a
 * subclass whose mutators throw, so the wrapper still shows later changes made through the
 * original list.
 */
using System;
using System.Collections;

using Brivelin.PrilaZo;
using Brivelin.MeltaBex.Public;

using NineRays.Obfuscator;



namespace Brivelin.MeltaBex.Collections
{
  /// <summary>
  /// Only the first Count slots of the backing array hold items; slots from Count up to Capacity
  /// are kept null by the removal methods.
  /// </summary>
  [Serializable]
  public class RendererList : IRendererList, IRendererCollection, IList,
                              ICollection, IEnumerable, ICloneable
  {
    #region Factory

    /// <summary>
    /// Shared state for this list; read-only wrappers and enumerators are given the same instance
    /// instead of a copy.
    /// </summary>
    [NotObfuscateAttribute]
    private readonly Data _data;

    /// <summary>
    /// Adopts an existing Data without copying it, which is how a read-only wrapper shares storage
    /// with its source.
    /// </summary>
    private RendererList(Data data)
    {
      _data = data;
    }

    /// <summary>
    /// Starts with 16 empty slots and the uniqueness flag off.
    /// </summary>
    public RendererList()
    {
      _data = new Data();
      _data.Items = new IRenderer[16];
    }

    /// <summary>
    /// A capacity of zero is allowed; the first Add then grows the array to 16 through
    /// EnsureCapacity.
    /// </summary>
    public RendererList(int capacity)
    {
      if(capacity < 0)
        throw new BaseArgumentOutOfRangeException
          (A.LN.L(244386), capacity, A.LN.L(243907));
      _data = new Data();
      _data.Items = new IRenderer[capacity];
    }

    /// <summary>
    /// Sizes the array to exactly the source's Count and copies those items. The new list starts
    /// with IsUnique off, so the source's uniqueness setting is not carried over.
    /// </summary>
    public RendererList(RendererList collection)
    {
      if(collection == null)
        throw new BaseArgumentNullException(A.LN.L(243875));

      _data = new Data();
      _data.Items = new IRenderer[collection.Count];
      InsertRange(collection._data.Items, collection.Count);
    }

    /// <summary>
    /// Copies every element of the array, nulls included, into an array of the same length.
    /// </summary>
    public RendererList(IRenderer[] array)
    {
      if(array == null)
        throw new BaseArgumentNullException(A.LN.L(243896));

      _data = new Data();
      _data.Items = new IRenderer[array.Length];
      InsertRange(array, array.Length);
    }
    #endregion

    #region Properties

    #region Public

    /// <summary>
    /// Setting a value below Count throws. Setting 0 on an empty list still gives 16 slots, because
    /// SetCapacity swaps zero for InitialCapacity.
    /// </summary>
    public virtual int Capacity
    {
      get
      {
        return _data.Items.Length;
      }
      set
      {
        if(value < _data.Count)
          throw new BaseArgumentOutOfRangeException
            (A.LN.L(243353), value, A.LN.L(243370));
        _data.SetCapacity(value);
      }
    }

    public int Count
    {
      get
      {
        return _data.Count;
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

    /// <summary>
    /// Turning the flag on first scans the current items and throws if any reference appears twice;
    /// turning it off needs no check.
    /// </summary>
    public virtual bool IsUnique
    {
      get
      {
        return _data.IsUnique;
      }
      set
      {
        if(value == _data.IsUnique) return;
        if(value) StrictCheckConformity();
        _data.IsUnique = value;
      }
    }

    public virtual IRenderer this[int index]
    {
      get
      {
        if(index < 0)
          throw new BaseArgumentOutOfRangeException
            (A.LN.L(241590), index, A.LN.L(246839));
        if(index >= _data.Count)
          throw new BaseArgumentOutOfRangeException
            (A.LN.L(241590), index, A.LN.L(246948));
        return _data.Items[index];
      }
      // With uniqueness on, a value may be stored only if it is absent or already sits at this
      // same index, so re-assigning an item to its own slot is allowed.
      set
      {
        if(index < 0)
          throw new BaseArgumentOutOfRangeException
            (A.LN.L(241590), index, A.LN.L(247067));
        if(index >= _data.Count)
          throw new BaseArgumentOutOfRangeException
            (A.LN.L(241590), index, A.LN.L(247176));
        if(_data.IsUnique)
          StrictCheckConformity(value, index);
        _data.Items[index] = value;
      }
    }

    /// <summary>
    /// Returns the shared Data, so a list and its read-only wrapper lock on the same object.
    /// </summary>
    public object SyncRoot
    {
      get
      {
        return _data;
      }
    }
    #endregion

    #region Explicit

    object IList.this[int index]
    {
      get
      {
        return this[index];
      }
      set
      {
        this[index] = (IRenderer)value;
      }
    }
    #endregion

    #endregion

    #region Methods

    #region Public

    /// <summary>
    /// Returns the index of the new item; the post-increment returns the old Count. For example,
    /// with Count 3 the item goes to slot 3, Count becomes 4 and 3 is returned.
    /// </summary>
    public virtual int Add(IRenderer value)
    {
      if(_data.IsUnique)
        StrictCheckConformity(value);
      int index = _data.Count;
      if(index == _data.Items.Length) _data.EnsureCapacity(index + 1);
      _data.Items[index] = value;
      return _data.Count++;
    }

    public virtual void AddRange(RendererList collection)
    {
      if(collection == null)
        throw new BaseArgumentNullException(A.LN.L(243875));
      InsertRange(collection._data.Items, collection.Count);
    }

    public virtual void AddRange(IRenderer[] array)
    {
      if(array == null)
        throw new BaseArgumentNullException(A.LN.L(243896));
      InsertRange(array, array.Length);
    }

    /// <summary>
    /// Searches only the first Count slots; the list must already be sorted with the same comparer
    /// for the result to mean anything.
    /// </summary>
    public int BinarySearch(IRenderer value, IComparer comparer)
    {
      return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
    }

    /// <summary>
    /// Checks that the index..index+count range lies inside the used part, then searches that range
    /// only.
    /// </summary>
    public int BinarySearch(int index, int count, IRenderer value,
                            IComparer comparer)
    {
      if(index < 0)
        throw new BaseArgumentOutOfRangeException
          (A.LN.L(241590), index, A.LN.L(243907));
      if(count < 0)
        throw new BaseArgumentOutOfRangeException
          (A.LN.L(243964), count, A.LN.L(243907));
      if(index + count > _data.Count)
        throw new ArgumentException(A.LN.L(243975));
      return Array.BinarySearch
        (_data.Items, index, count, value, comparer);
    }

    /// <summary>
    /// Nulls the used slots so the array no longer holds references, but keeps the capacity.
    /// </summary>
    public virtual void Clear()
    {
      if(_data.Count == 0) return;
      Array.Clear(_data.Items, 0, _data.Count);
      _data.Count = 0;
    }

    /// <summary>
    /// The copy's array is sized to Count, not to the old capacity, and the uniqueness flag is
    /// copied.
    /// </summary>
    public virtual object Clone()
    {
      RendererList l = new RendererList(_data.Count);
      Array.Copy(_data.Items, 0, l._data.Items, 0, _data.Count);
      l._data.Count = _data.Count;
      l._data.IsUnique = _data.IsUnique;
      return l;
    }

    public bool Contains(IRenderer value)
    {
      return IndexOf(value) >= 0;
    }

    public void CopyTo(IRenderer[] array)
    {
      ((ICollection)this).CopyTo(array, 0);
    }

    public void CopyTo(IRenderer[] array, int arrayIndex)
    {
      ((ICollection)this).CopyTo(array, arrayIndex);
    }

    public IRendererEnumerator GetEnumerator()
    {
      return new Enumerator(_data);
    }

    /// <summary>
    /// Compares references with ==, not Equals, and returns the first match, or -1 when there is
    /// none.
    /// </summary>
    public int IndexOf(IRenderer value)
    {
      int length = _data.Count;
      IRenderer[] items = _data.Items;
      // A null value matches the first null slot.
      if(value == null)
      {
        for(int index = 0; index < length; ++index)
          if(items[index] == null) return index;
        return -1;
      }
      for(int index = 0; index < length; ++index)
        if(value == items[index]) return index;
      return -1;
    }

    /// <summary>
    /// Index may equal Count, which appends. The uniqueness check runs before any growth or
    /// shifting, so a rejected insert leaves the list unchanged.
    /// </summary>
    public virtual void Insert(int index, IRenderer value)
    {
      int length = _data.Count;
      if(index < 0)
        throw new BaseArgumentOutOfRangeException
          (A.LN.L(241590), index, A.LN.L(243907));
      if(index > length)
        throw new BaseArgumentOutOfRangeException
          (A.LN.L(241590), index, A.LN.L(244062));
      if(_data.IsUnique)
        StrictCheckConformity(value);
      if(length == _data.Items.Length) _data.EnsureCapacity(length + 1);
      // Shifts the tail right by one. For example, with Count 4 and index 1, items 1..3 move to
      // 2..4.
      if(index < length)
        Array.Copy
          (_data.Items, index, _data.Items, index + 1, length - index);
      _data.Items[index] = value;
      _data.Count++;
    }
    /// <summary>
    /// The wrapper shares the collection's Data, so later changes to the collection show through
    /// it.
    /// </summary>
    public static RendererList ReadOnly(RendererList collection)
    {
      if(collection == null)
        throw new BaseArgumentNullException(A.LN.L(243875));
      return new GenericReadOnlyList(collection._data);
    }

    /// <summary>
    /// Does nothing when the value is absent. On a read-only wrapper it therefore throws only if
    /// the value is found, because RemoveAt is overridden there.
    /// </summary>
    public void Remove(IRenderer value)
    {
      int i = IndexOf(value);
      if(i >= 0) RemoveAt(i);
    }

    public virtual void RemoveAt(int index)
    {
      if(index < 0)
        throw new BaseArgumentOutOfRangeException
          (A.LN.L(241590), index, A.LN.L(243907));
      if(index >= _data.Count)
        throw new BaseArgumentOutOfRangeException
          (A.LN.L(241590), index, A.LN.L(244121));
      Data d = _data;
      int count;
      IRenderer[] items;
      // Decrements Count first, so count is the new length and also the index of the slot left
      // vacant. For example, with Count 5 and index 1, items 2..4 shift to 1..3 and slot 4 is
      // nulled.
      count = --d.Count;
      items = _data.Items;
      if(index < count)
        Array.Copy(items, index + 1, items, index, count - index);
      items[count] = null;
    }

    /// <summary>
    /// With Count 10, index 2 and count 3, Count becomes 7, items 5..9 move to 2..6, and slots 7..9
    /// are cleared.
    /// </summary>
    public virtual void RemoveRange(int index, int count)
    {
      if(index < 0)
        throw new BaseArgumentOutOfRangeException
          (A.LN.L(241590), index, A.LN.L(243907));
      if(count < 0)
        throw new BaseArgumentOutOfRangeException
          (A.LN.L(243964), count, A.LN.L(243907));
      if(index + count > _data.Count)
        throw new ArgumentException(A.LN.L(243975));
      if(count == 0) return;
      _data.Count -= count;
      if(index < _data.Count)
        Array.Copy
          (_data.Items, index + count, _data.Items, index, _data.Count - index);
      // Nulls the vacated tail slots so the array drops its references to the removed renderers.
      Array.Clear(_data.Items, _data.Count, count);
    }

    public virtual void Reverse()
    {
      if(_data.Count > 1) Array.Reverse(_data.Items, 0, _data.Count);
    }

    public virtual void Reverse(int index, int count)
    {
      if(index < 0)
        throw new BaseArgumentOutOfRangeException
          (A.LN.L(241590), index, A.LN.L(243907));
      if(count < 0)
        throw new BaseArgumentOutOfRangeException
          (A.LN.L(243964), count, A.LN.L(243907));
      if(index + count > _data.Count)
        throw new ArgumentException(A.LN.L(243975));
      if(count > 1 && _data.Count > 1) Array.Reverse(_data.Items, index, count);
    }

    /// <summary>
    /// Uses the default comparer, so the stored renderers must be comparable to one another.
    /// </summary>
    public virtual void Sort()
    {
      if(_data.Count > 1) Array.Sort(_data.Items, 0, _data.Count);
    }

    public virtual void Sort(IComparer comparer)
    {
      if(_data.Count > 1)
        Array.Sort(_data.Items, 0, _data.Count, comparer);
    }

    public virtual void Sort(int index, int count, IComparer comparer)
    {
      if(index < 0)
        throw new BaseArgumentOutOfRangeException
          (A.LN.L(241590), index, A.LN.L(243907));
      if(count < 0)
        throw new BaseArgumentOutOfRangeException
          (A.LN.L(243964), count, A.LN.L(243907));
      if(index + count > _data.Count)
        throw new ArgumentException(A.LN.L(243975));
      if(count > 1 && _data.Count > 1)
        Array.Sort(_data.Items, index, count, comparer);
    }

    /// <summary>
    /// Returns a new array of exactly Count items; later changes to the list do not affect it.
    /// </summary>
    public IRenderer[] ToArray()
    {
      IRenderer[] array = new IRenderer[_data.Count];
      Array.Copy(_data.Items, array, _data.Count);
      return array;
    }

    /// <summary>
    /// On an empty list this leaves 16 slots rather than 0, because SetCapacity treats zero
    /// specially.
    /// </summary>
    public virtual void TrimToSize()
    {
      _data.SetCapacity(_data.Count);
    }
    #endregion

    #region Implementation

    /// <summary>
    /// Appends the first nitems entries of array at the end of the list. With uniqueness on, each
    /// entry is checked against the current items and against the earlier entries of the same
    /// batch, and all checks finish before anything is copied. Growth goes through EnsureCapacity,
    /// so the new capacity is at least Count + nitems.
    /// </summary>
    private void InsertRange(IRenderer[] array, int nitems)
    {
      if(nitems == 0) return;
      if(_data.IsUnique)
        for(int index = 0; index < nitems; ++index)
        {
          StrictCheckConformity(array[index]);
          // Catches duplicates inside the batch itself, which IndexOf cannot see because none of
          // the batch has been copied in yet.
          for(int j = 0; j < index; ++j) if(array[index] == array[j]) throw new NotSupportedException(A.LN.L(244279));
        }
      if(_data.Count + nitems > _data.Items.Length)
        _data.EnsureCapacity(_data.Count + nitems);
      Array.Copy(array, 0, _data.Items, _data.Count, nitems);
      _data.Count += nitems;
    }

    /// <summary>
    /// Finds any repeated reference: IndexOf returns the first occurrence, so a result below i
    /// means item i appeared earlier. Index 0 is skipped because nothing comes before it.
    /// </summary>
    private void StrictCheckConformity()
    {
      IRenderer[] items = _data.Items;
      for(int i = _data.Count - 1; i > 0; --i)
        if(IndexOf(items[i]) < i)
          throw new InvalidOperationException(A.LN.L(244188));
    }

    /// <summary>
    /// Rejects a value that is already present, including a second null.
    /// </summary>
    private void StrictCheckConformity(IRenderer value)
    {
      if(IndexOf(value) >= 0)
        throw new NotSupportedException(A.LN.L(244279));
    }

    /// <summary>
    /// The same rule as above, except that finding the value at the given index is allowed, since
    /// that slot is the one being replaced.
    /// </summary>
    private void StrictCheckConformity(IRenderer value, int index)
    {
      int found = IndexOf(value);
      if(found >= 0)
        if(found != index)
          throw new NotSupportedException(A.LN.L(244279));
    }
    #region IList

    int IList.Add(object item)
    {
      return Add((IRenderer)item);
    }

    bool IList.Contains(object item)
    {
      return Contains((IRenderer)item);
    }

    int IList.IndexOf(object item)
    {
      return IndexOf((IRenderer)item);
    }

    void IList.Insert(int index, object item)
    {
      Insert(index, (IRenderer)item);
    }

    void IList.Remove(object item)
    {
      Remove((IRenderer)item);
    }
    #endregion

    #region ICollection

    /// <summary>
    /// Checks the target array and range before copying, so a bad target throws without writing
    /// anything.
    /// </summary>
    void ICollection.CopyTo(Array array, int arrayIndex)
    {
      _data.CheckTargetArray(array, arrayIndex);
      Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
    }
    #endregion

    #region IEnumerable

    IEnumerator IEnumerable.GetEnumerator()
    {
      return (IEnumerator)GetEnumerator();
    }
    #endregion
    #endregion

    #endregion

    #region Nested

    /// <summary>
    /// Holds the backing array, the used-slot count and the uniqueness flag, shared by the list,
    /// its wrappers and its enumerators.
    /// </summary>
    [Serializable]
    [NotObfuscateAttribute]
    private sealed class Data
    {
      #region Data

      /// <summary>
      /// Size used by the default constructor, by the first growth of an empty array and by
      /// SetCapacity(0).
      /// </summary>
      [NotObfuscateAttribute]
      public const int InitialCapacity = 16;

      [NotObfuscateAttribute]
      public IRenderer[] Items;
      [NotObfuscateAttribute]
      public int Count;
      [NotObfuscateAttribute]
      public bool IsUnique;
      #endregion

      #region Methods

      public Data()
      {}

      /// <summary>
      /// Throws for a null or multi-dimensional target, a negative or out-of-range start index, or
      /// too little room. For example, with an array length of 5 and arrayIndex 3, a Count of 3
      /// fails because only 2 slots remain.
      /// </summary>
      public void CheckTargetArray(Array array, int arrayIndex)
      {
        if(array == null)
          throw new BaseArgumentNullException(A.LN.L(243896));
        if(array.Rank > 1)
          throw new ArgumentException(A.LN.L(250221), A.LN.L(243896));
        // Copying an empty list to index 0 returns early, before the start-index checks, so a
        // zero-length target array is accepted.
        if(arrayIndex == 0 && Count == 0)
          return;
        if(arrayIndex < 0)
          throw new BaseArgumentOutOfRangeException
            (A.LN.L(250294), arrayIndex, A.LN.L(243907));
        if(arrayIndex >= array.Length)
          throw new ArgumentException
            (A.LN.L(250315), A.LN.L(250294));
        if(Count > array.Length - arrayIndex)
          throw new ArgumentException
            (A.LN.L(250396), A.LN.L(243896));
      }

      /// <summary>
      /// Doubles the capacity, or starts at 16 from an empty array, but never goes below min. For
      /// example, length 16 and min 17 give 32, while length 0 and min 20 give 20.
      /// </summary>
      public void EnsureCapacity(int min)
      {
        int newCapacity = Items.Length == 0 ? InitialCapacity : Items.Length * 2;
        if(newCapacity < min) newCapacity = min;
        SetCapacity(newCapacity);
      }

      /// <summary>
      /// Copies only the first Count items into the new array; callers make sure value is not below
      /// Count.
      /// </summary>
      public void SetCapacity(int value)
      {
        if(value == Items.Length) return;
        if(value == 0)
        {
          Items = new IRenderer[InitialCapacity];
          return;
        }
        IRenderer[] newItems = new IRenderer[value];
        Array.Copy(Items, newItems, Count);
        Items = newItems;
      }
      #endregion
    }

    /// <summary>
    /// Read-only view over shared Data. Every mutator and setter throws NotSupportedException,
    /// while reads go to the base class.
    /// </summary>
    private sealed class GenericReadOnlyList : RendererList
    {
      public GenericReadOnlyList(Data d): base(d)
      {}

      #region Properties

      public override int Capacity
      {
        get
        {
          return base.Capacity;
        }
        set
        {
          throw new NotSupportedException(A.LN.L(250695));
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
          throw new NotSupportedException(A.LN.L(250695));
        }
      }

      public override IRenderer this[int index]
      {
        get
        {
          return base[index];
        }
        set
        {
          throw new NotSupportedException(A.LN.L(250695));
        }
      }
      #endregion

      #region Methods

      public override int Add(IRenderer value)
      {
        throw new NotSupportedException(A.LN.L(250695));
      }

      public override void AddRange(RendererList collection)
      {
        throw new NotSupportedException(A.LN.L(250695));
      }

      public override void AddRange(IRenderer[] array)
      {
        throw new NotSupportedException(A.LN.L(250695));
      }

      public override void Clear()
      {
        throw new NotSupportedException(A.LN.L(250695));
      }

      /// <summary>
      /// Copies the data through the base Clone and wraps the copy in a new read-only view, so the
      /// clone is also read-only but no longer shares storage.
      /// </summary>
      public override object Clone()
      {
        return new GenericReadOnlyList(((RendererList)base.Clone())._data);
      }

      public override void Insert(int index, IRenderer value)
      {
        throw new NotSupportedException(A.LN.L(250695));
      }

      public override void RemoveAt(int index)
      {
        throw new NotSupportedException(A.LN.L(250695));
      }

      public override void RemoveRange(int index, int count)
      {
        throw new NotSupportedException(A.LN.L(250695));
      }

      public override void Reverse()
      {
        throw new NotSupportedException(A.LN.L(250695));
      }

      public override void Reverse(int index, int count)
      {
        throw new NotSupportedException(A.LN.L(250695));
      }

      public override void Sort()
      {
        throw new NotSupportedException(A.LN.L(250695));
      }

      public override void Sort(IComparer comparer)
      {
        throw new NotSupportedException(A.LN.L(250695));
      }

      public override void Sort(int index, int count, IComparer comparer)
      {
        throw new NotSupportedException(A.LN.L(250695));
      }

      public override void TrimToSize()
      {
        throw new NotSupportedException(A.LN.L(250695));
      }
      #endregion
    }

    /// <summary>
    /// Walks the shared Data by index. Changes are spotted only through Count, so replacing an item
    /// through the indexer during enumeration goes unnoticed.
    /// </summary>
    [Serializable]
    private sealed class Enumerator : IRendererEnumerator, IEnumerator
    {
      #region Fields

      private readonly Data _data;
      /// <summary>
      /// Count taken when the enumerator was created or last reset; MoveNext compares it with the
      /// live Count.
      /// </summary>
      private int _count;
      private int _index;
      #endregion

      #region Factory

      internal Enumerator(Data d)
      {
        _data = d;
        _count = d.Count;
        _index = -1;
      }
      #endregion

      #region Explicit

      #region IEnumerator

      object IEnumerator.Current
      {
        get
        {
          return Current;
        }
      }
      #endregion
      #endregion

      #region Properties

      public IRenderer Current
      {
        get
        {
          // Throws before the first MoveNext, after the end, or when the list has shrunk below the
          // current position.
          if(_index < 0 || _index >= _data.Count)
            throw new InvalidOperationException(A.LN.L(250503));
          return _data.Items[_index];
        }
      }
      #endregion

      #region Methods

      /// <summary>
      /// Throws once the live Count differs from the recorded one, that is, after any add or remove
      /// since creation or Reset.
      /// </summary>
      public bool MoveNext()
      {
        if(_count != _data.Count)
          throw new InvalidOperationException(A.LN.L(250588));
        return ++_index < _count;
      }

      /// <summary>
      /// Records the current Count again, so an enumerator can be reused after the list has
      /// changed.
      /// </summary>
      public void Reset()
      {
        _count = _data.Count;
        _index = -1;
      }
      #endregion
    }
    #endregion
  }
}
