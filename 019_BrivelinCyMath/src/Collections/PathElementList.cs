using System;
using System.Collections;
using NineRays.Obfuscator;
using Brivelin.PrilaZo;
using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyMath.Collections
{
 /// <summary>
 ///    Strongly typed list of path elements which can optionally reject duplicate references.
 /// Synchronized methods are not provided; SyncRoot can be used by external wrappers.
 /// The static method ReadOnly returns a read-only view sharing the same storage.
 /// </summary>
 [Serializable]
 public class PathElementList : IPathElementList, IList, ICloneable
 {
  #region Fields

  [NotObfuscate]
  private readonly Data _data;

  #endregion

  #region Constructors

  /// <summary>
  /// Wraps existing storage without copying it. ReadOnly uses this so the view sees every later
  /// change made through the original list.
  /// </summary>
  private PathElementList(Data data)
  {
   this._data = data;
  }

  public
  PathElementList()
  {
   this._data = new Data();
   this._data.Items = new PathElement[Data.DefaultCapacity];
  }

  public
  PathElementList(int capacity)
  {
   if (capacity < 0)
    throw new BaseArgumentOutOfRangeException(W.L(8423), capacity, W.L(7912));
   this._data = new Data();
   this._data.Items = new PathElement[capacity];
  }

  public
  PathElementList(PathElementList collection)
  {
   if (collection == null)
    throw new BaseArgumentNullException(W.L(8036));
   this._data = new Data();
   // Starts with exactly as many slots as the source has elements. When the source is empty, the
   // array has length zero and the first Add grows it to DefaultCapacity.
   this._data.Items = new PathElement[collection.Count];
   this.AddRange(collection._data.Items, collection.Count);
  }

  public
  PathElementList(PathElement[] array)
  {
   if (array == null)
    throw new BaseArgumentNullException(W.L(8057));
   this._data = new Data();
   this._data.Items = new PathElement[array.Length];
   this.AddRange(array, array.Length);
  }

  #endregion

  #region Properties

  public virtual int Capacity
  {
   get { return this._data.Items.Length; }

   set
   {
    // Capacity can never drop below Count, so SetCapacity's copy of Count elements always fits.
    if (value < this._data.Count)
     throw new BaseArgumentOutOfRangeException(W.L(7830), value, W.L(7847));
    this._data.SetCapacity(value);
   }
  }

  public int Count
  { get { return this._data.Count; } }

  public virtual bool IsFixedSize
  { get { return false; } }

  public virtual bool IsReadOnly
  { get { return false; } }

  public bool IsSynchronized
  { get { return false; } }

  public virtual bool IsUnique
  {
   get { return this._data.IsUnique; }

   set
   {
    // Turning uniqueness on first checks the current contents and throws if a duplicate reference
    // exists. Turning it off never throws.
    if (value == this._data.IsUnique)
     return;
    if (value)
     ThrowIfNotUnique();
    this._data.IsUnique = value;
   }
  }

  public virtual PathElement this[int index]
  {
   get
   {
    if (index < 0)
     throw new BaseArgumentOutOfRangeException(W.L(1723), index, W.L(7912));
    if (index >= this._data.Count)
     throw new BaseArgumentOutOfRangeException(W.L(1723), index, W.L(7969));
    return this._data.Items[index];
   }

   set
   {
    if (index < 0)
     throw new BaseArgumentOutOfRangeException(W.L(1723), index, W.L(7912));
    if (index >= this._data.Count)
     throw new BaseArgumentOutOfRangeException(W.L(1723), index, W.L(7969));
    // The index is passed so that assigning an element to the slot it already holds is not counted
    // as a duplicate.
    if (this._data.IsUnique)
     ThrowIfNotUnique(value, index);
    this._data.Items[index] = value;
   }
  }

  object IList.this[int index]
  {
   get { return this[index]; }
   set { this[index] = (PathElement)value; }
  }

  /// <summary>
  /// Locking on the shared Data means a list and its read-only views use one lock object.
  /// </summary>
  public object SyncRoot
  { get { return this._data; } }

  #endregion

  #region Methods

  public virtual int Add(PathElement value)
  {
   if (this._data.IsUnique)
    ThrowIfNotUnique(value);
   int count = this._data.Count;
   // Grows only when the array is full, so Items.Length is always at least Count + 1 before the
   // store.
   if (count == this._data.Items.Length)
    this._data.EnsureCapacity(count + 1);
   this._data.Items[count] = value;
   // Returns the index of the new element, which is the Count before the increment.
   return this._data.Count++;
  }

  int IList.Add(object value)
  { return this.Add((PathElement)value); }

  public virtual void AddRange(PathElementList collection)
  {
   if (collection == null)
    throw new BaseArgumentNullException(W.L(8036));
   this.AddRange(collection._data.Items, collection.Count);
  }

  public virtual void AddRange(PathElement[] array)
  {
   if (array == null)
    throw new BaseArgumentNullException(W.L(8057));
   this.AddRange(array, array.Length);
  }

  /// <summary>
  /// Searches the whole sorted List for an element using the specified comparer and returns
  /// the zero-based index of the first occurrence.
  /// </summary>
  /// <param name="value">The element to locate. The value can be null for reference types.</param>
  /// <param name="comparer">The Comparer implementation to use when comparing elements, or null to use the default Comparer.</param>
  /// <returns>The zero-based index of the first occurrence of value within the sorted List,
  /// if found; otherwise, a negative number.</returns>
  public int
  BinarySearch(PathElement value, IComparer comparer)
  {
   return Array.BinarySearch(this._data.Items,
    0, this._data.Count, value, comparer);
  }

  /// <summary>
  /// Searches a range of elements in the sorted List for an element using the specified
  /// comparer and returns the zero-based index of the first occurrence.
  /// </summary>
  /// <param name="index">The zero-based starting index of the range to search.</param>
  /// <param name="count">The length of the range to search.</param>
  /// <param name="value">The element to locate. The value can be null for reference types.</param>
  /// <param name="comparer">The IComparer implementation to use when comparing elements.</param>
  /// <returns>The zero-based index of the first occurrence of value within the sorted List,
  /// if found; otherwise, a negative number.</returns>
  public int
  BinarySearch(int index, int count, PathElement value, IComparer comparer)
  {
   if (index < 0)
    throw new BaseArgumentOutOfRangeException(W.L(1723), index, W.L(7912));
   if (count < 0)
    throw new BaseArgumentOutOfRangeException(W.L(8068), count, W.L(7912));
   if ((index + count) > this._data.Count)
    throw new BaseArgumentException(W.L(8079));
   return Array.BinarySearch(this._data.Items,
    index, count, value, comparer);
  }

  public virtual void
  Clear()
  {
   if (this._data.Count == 0)
    return;
   // Clears the used slots so the array no longer holds references to removed elements. The
   // capacity is kept.
   Array.Clear(this._data.Items, 0, this._data.Count);
   this._data.Count = 0;
  }

  public virtual object
  Clone()
  {
   // A shallow copy: the new list holds the same element references and keeps the IsUnique
   // setting.
   PathElementList pathElementList = new PathElementList(this._data.Count);
   Array.Copy(this._data.Items, 0, pathElementList._data.Items, 0, this._data.Count);
   pathElementList._data.Count = this._data.Count;
   pathElementList._data.IsUnique = this._data.IsUnique;
   return pathElementList;
  }

  public bool
  Contains(PathElement value)
  { return this.IndexOf(value) >= 0; }

  bool
  IList.Contains(object value)
  { return this.Contains((PathElement)value); }

  public PathElementList
  Copy()
  {
   int copyCount = this._data.Count; // Save because this._data.Count may change during copiyng.
   PathElementList pathElementList = new PathElementList(copyCount);
   PathElement[] sourceArray = this._data.Items;
   PathElement[] destinationArray = pathElementList._data.Items;
   for (int index = 0; index < copyCount; ++index)
    if (sourceArray[index] != null) // No other way to make deep copy.
     destinationArray[index] = (PathElement)sourceArray[index].Clone();
   pathElementList._data.Count = copyCount;
   return pathElementList;
  }

  public void CopyTo(PathElement[] array)
  { ((ICollection)this).CopyTo(array, 0); }

  public void CopyTo(PathElement[] array, int arrayIndex)
  { ((ICollection)this).CopyTo(array, arrayIndex); }

  void ICollection.CopyTo(Array array, int arrayIndex)
  {
   this._data.CopyToCheck(array, arrayIndex);
   Array.Copy(this._data.Items, 0, array, arrayIndex, this._data.Count);
  }

  public IPathElementEnumerator GetEnumerator()
  { return new Enumerator(this._data); }

  IEnumerator IEnumerable.GetEnumerator()
  { return (IEnumerator)this.GetEnumerator(); }

  public int
  IndexOf(PathElement value)
  {
   int count = this._data.Count;
   PathElement[] items = this._data.Items;
   // Null is matched by a separate loop. Other values are found by reference identity only, so
   // elements that compare equal but are different objects are treated as distinct.
   if (value == null)
   {
    for (int i = 0; i < count; ++i)
     if (items[i] == null)
      return i;
    return -1;
   }
   for (int i = 0; i < count; ++i)
    if (object.ReferenceEquals(value, items[i]))
     return i;
   return -1;
  }

  int
  IList.IndexOf(object value)
  { return this.IndexOf((PathElement)value); }

  public virtual void
  Insert(int index, PathElement value)
  {
   int count = this._data.Count;
   if (index < 0)
    throw new BaseArgumentOutOfRangeException(W.L(1723), index, W.L(7912));
   if (index > count)
    throw new BaseArgumentOutOfRangeException(W.L(1723), index, W.L(8166));
   if (this._data.IsUnique)
    ThrowIfNotUnique(value);
   if (count == this._data.Items.Length)
    this._data.EnsureCapacity(count + 1);
   // When index equals count, this is an append and no elements need to move.
   if (index < count)
    Array.Copy(this._data.Items, index, this._data.Items, index + 1, count - index);
   this._data.Items[index] = value;
   this._data.Count++;
  }

  void
  IList.Insert(int index, object value)
  { this.Insert(index, (PathElement)value); }

  public static PathElementList
  ReadOnly(PathElementList collection)
  {
   if (collection == null)
    throw new BaseArgumentNullException(W.L(8036));
   // The view shares the same Data instance, so later changes to the source list show through it.
   return new ReadOnlyList(collection._data);
  }

  public void
  Remove(PathElement value)
  {
   int index = this.IndexOf(value);
   if (index >= 0)
    this.RemoveAt(index);
  }

  void
  IList.Remove(object value)
  { this.Remove((PathElement)value); }

  public virtual void
  RemoveAt(int index)
  {
   if (index < 0)
    throw new BaseArgumentOutOfRangeException(W.L(1723), index, W.L(7912));
   if (index >= this._data.Count)
    throw new BaseArgumentOutOfRangeException(W.L(1723), index, W.L(7969));
   // Count is lowered first so that count becomes the index of the last used slot. The shift then
   // closes the gap and that slot is cleared to null.
   this._data.Count--;
   int count = this._data.Count;
   PathElement[] items = this._data.Items;
   if (index < count)
    Array.Copy(items, index + 1, items, index, count - index);
   items[count] = null;
  }

  public virtual void
  RemoveRange(int index, int count)
  {
   if (index < 0)
    throw new BaseArgumentOutOfRangeException(W.L(1723), index, W.L(7912));
   if (count < 0)
    throw new BaseArgumentOutOfRangeException(W.L(8068), count, W.L(7912));
   if ((index + count) > this._data.Count)
    throw new BaseArgumentException(W.L(8079));
   if (count == 0)
    return;
   // Count shrinks before the shift, so Count - index is the number of trailing elements to move
   // down. With Count 10, index 2 and count 3, Count becomes 7 and 5 elements move from 5 to 2.
   // Then slots 7 to 9 are cleared.
   this._data.Count -= count;
   if (index < this._data.Count)
    Array.Copy(this._data.Items, index + count, this._data.Items, index,
     this._data.Count - index);
   Array.Clear(this._data.Items, this._data.Count, count);
  }

  public virtual void
  Reverse()
  {
   if (this._data.Count > 1)
    Array.Reverse(this._data.Items, 0, this._data.Count);
  }

  public virtual void
  Reverse(int index, int count)
  {
   if (index < 0)
    throw new BaseArgumentOutOfRangeException(W.L(1723), index, W.L(7912));
   if (count < 0)
    throw new BaseArgumentOutOfRangeException(W.L(8068), count, W.L(7912));
   if ((index + count) > this._data.Count)
    throw new BaseArgumentException(W.L(8079));
   // Reversing or sorting fewer than two elements has no effect, so the Array call is skipped. The
   // range is still validated first.
   if (count > 1 && this._data.Count > 1)
    Array.Reverse(this._data.Items, index, count);
  }

  /// <summary>
  /// Sorts the elements in the whole List using the default comparer.
  /// </summary>
  public virtual void
  Sort()
  {
   if (this._data.Count > 1)
    Array.Sort(this._data.Items, 0, this._data.Count);
  }

  /// <summary>
  /// Sorts the elements in the whole List using the specified Comparer.
  /// </summary>
  /// <param name="comparer">The Comparer implementation to use when comparing elements, or null to use the default Comparer.</param>
  public virtual void
  Sort(IComparer comparer)
  {
   if (this._data.Count > 1)
    Array.Sort(this._data.Items, 0, this._data.Count, comparer);
  }

  /// <summary>
  /// Sorts the elements in a range of elements in List using the specified Comparer.
  /// </summary>
  /// <param name="index">The zero-based starting index of the range to sort.</param>
  /// <param name="count">The length of the range to sort.</param>
  /// <param name="comparer">The Comparer implementation to use when comparing elements, or null to use the default Comparer.</param>
  public virtual void
  Sort(int index, int count, IComparer comparer)
  {
   if (index < 0)
    throw new BaseArgumentOutOfRangeException(W.L(1723), index, W.L(7912));
   if (count < 0)
    throw new BaseArgumentOutOfRangeException(W.L(8068), count, W.L(7912));
   if ((index + count) > this._data.Count)
    throw new BaseArgumentException(W.L(8079));
   if (count > 1 && this._data.Count > 1)
    Array.Sort(this._data.Items, index, count, comparer);
  }

  public PathElement[]
  ToArray()
  {
   PathElement[] items = new PathElement[this._data.Count];
   Array.Copy(this._data.Items, items, this._data.Count);
   return items;
  }

  public virtual void
  TrimToSize()
  { this._data.SetCapacity(this._data.Count); }

  private void
  AddRange(PathElement[] items, int count)
  {
   if (count == 0)
    return;
   if (this._data.IsUnique)
    for (int i = 0; i < count; ++i)
    {
     this.ThrowIfNotUnique(items[i]);
     for (int j = 0; j < i; ++j)
      if (object.ReferenceEquals(items[i], items[j]))
       throw new BaseNotSupportedException(W.L(8316)); // Collection does not support copies of the same object.
    }
   if (this._data.Count + count > this._data.Items.Length)
    this._data.EnsureCapacity(this._data.Count + count);
   Array.Copy(items, 0, this._data.Items, this._data.Count, count);
   this._data.Count += count;
  }

  private void
  ThrowIfNotUnique()
  {
   PathElement[] items = this._data.Items;
   // Scans from the last element down to index 1; an element fails when IndexOf finds an earlier
   // equal reference. Index 0 needs no check, since any duplicate of it is caught at its later
   // position. For items [a, b, a], index 2 gives IndexOf 0, which is less than 2, so it throws.
   for (int index = this._data.Count - 1; index > 0; --index)
    if (this.IndexOf(items[index]) < index) // Check from the end because after inserting new values, the new values have higher index.
     throw new InvalidOperationException(W.L(8225)); // Operation failed because the collection contains duplicates violating keys protocol.
  }

  private void
  ThrowIfNotUnique(PathElement value)
  {
   if (this.IndexOf(value) >= 0)
    throw new BaseNotSupportedException(W.L(8316)); // Collection does not support copies of the same object.
  }

  private void
  ThrowIfNotUnique(PathElement value, int index)
  {
   int otherIndex = this.IndexOf(value);
   if (otherIndex >= 0 && otherIndex != index)
    throw new BaseNotSupportedException(W.L(8316)); // Collection does not support copies of the same object.
  }
  #endregion

  /// <summary>
  /// Storage shared by a list and the read-only views created from it.
  /// </summary>
  [Serializable]
  [NotObfuscate]
  private sealed class Data
  {
   #region Fields

   [NotObfuscate] public PathElement[] Items;

   [NotObfuscate] public int Count;

   [NotObfuscate] public bool IsUnique;
   public const int DefaultCapacity = 16; // Default Items.Length for any new created list.

   #endregion

   #region Constructors

   public
   Data()
   {
   }

   #endregion

   #region Methods

   public void
   CopyToCheck(Array array, int arrayIndex)
   {
    if (array == null)
     throw new BaseArgumentNullException(W.L(8057));
    if (array.Rank > 1)
     throw new BaseArgumentException(W.L(8702), W.L(8057));
    // An empty copy to index 0 is allowed even into a zero-length array, which would otherwise
    // fail the next bound check.
    if (arrayIndex == 0 && this.Count == 0)
     return;
    if (arrayIndex < 0)
     throw new BaseArgumentOutOfRangeException(W.L(8775), arrayIndex, W.L(7912));
    if (arrayIndex >= array.Length)
     throw new BaseArgumentException(W.L(8796), W.L(8775));
    if (this.Count > array.Length - arrayIndex)
     throw new BaseArgumentException(W.L(8877), W.L(8057));
   }

   public void
   EnsureCapacity(int min)
   {
    // Growth doubles the current length, or starts at DefaultCapacity from an empty array, and grows further
    // only if min needs more. From length 16, EnsureCapacity(17) gives 32, and EnsureCapacity(40)
    // gives 40.
    int capacity = this.Items.Length == 0 ? DefaultCapacity : this.Items.Length * 2;
      if (capacity < min) capacity = min;
    this.SetCapacity(capacity);
   }

   public void
   SetCapacity(int value)
   {
    if (value == this.Items.Length)
     return;
    if (value == 0)
    {
     this.Items = new PathElement[DefaultCapacity];
     return;
    }
    PathElement[] items = new PathElement[value];
    Array.Copy(this.Items, items, this.Count);
    this.Items = items;
   }
   #endregion
  }

  [Serializable]
  private sealed class Enumerator : IPathElementEnumerator, IEnumerator
  {
   #region Fields

   private readonly Data _data;

   private int _count;

   private int _index;

   #endregion

   #region Constructors

   internal
   Enumerator(Data data)
   {
    this._data = data;
    this._count = data.Count;
    this._index = -1;
   }
   #endregion

   #region Properties

   public PathElement
   Current
   {
    get
    {
     // Checks against the live Count, not the saved _count, so Current throws if the list shrank
     // below the position.
     if (this._index < 0 || this._index >= this._data.Count)
      throw new InvalidOperationException((W.L(8984))); // Enumerator is positioned before the first element of the collection or after the last element.
     return this._data.Items[this._index];
    }
   }

   object IEnumerator.Current
   { get {return this.Current;} }
   #endregion
   #region Methods

   public bool
   MoveNext()
   {
    // Any change in Count since creation or Reset makes enumeration throw. An in-place change that
    // keeps Count the same, such as an indexer set, a sort or a reverse, is not detected.
    if (this._count != this._data.Count)
     throw new InvalidOperationException(W.L(9069)); // Collection was modified after the enumerator was created.
    return ++this._index < this._count;
   }

   public void
   Reset()
   {
    this._count = this._data.Count;
    this._index = -1;
   }
   #endregion
  }

  private sealed class ReadOnlyList : PathElementList
  {
   #region Constructors

   public
   ReadOnlyList(Data data)
    : base(data)
   {
   }

   #endregion

   #region Properties

   public override int Capacity
   {
    get { return base.Capacity; }
    set { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.
   }

   public override bool IsFixedSize
   { get { return true; } }

   public override bool IsReadOnly
   { get { return true; } }

   public override bool IsUnique
   {
    get { return base.IsUnique; }
    set { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.
   }

   public override PathElement this[int index]
   {
    get { return base[index]; }
    set { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.
   }
   #endregion
   #region Methods

   public override int
   Add(PathElement value)
   { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.

   public override void
   AddRange(PathElementList collection)
   { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.

   public override void
   AddRange(PathElement[] array)
   { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.

   public override void
   Clear()
   { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.

   public override object
   Clone()
   {
    // Clones the current contents into new storage and wraps them read-only. The clone does not
    // track the source list afterwards.
    return new ReadOnlyList(((PathElementList)(base.Clone()))._data);
   }

   public override void
   Insert(int index, PathElement value)
   { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.

   public override void
   RemoveAt(int index)
   { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.

   public override void
   RemoveRange(int index, int count)
   { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.

   public override void
   Reverse()
   { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.

   public override void
   Reverse(int index, int count)
   { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.

   public override void
   Sort()
   { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.

   public override void
   Sort(IComparer comparer)
   { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.

   public override void
   Sort(int index, int count, IComparer comparer)
   { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.

   public override void
   TrimToSize()
   { throw new BaseNotSupportedException(W.L(9176)); } // Read only collection cannot be changed.
   #endregion
  }
 }
}
