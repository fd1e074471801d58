/*
 * Keeps material references in a growable array held by a private Data object, and exposes them as
 * a typed list and through the non-generic IList and ICollection contracts. The list, its
 * enumerators and any read-only wrapper made by ReadOnly all point at the same Data instance. So
 * changes made through the writable list show through the wrapper, and an enumerator notices a
 * count change on its next MoveNext. An optional uniqueness mode, stored on Data, makes Add,
 * Insert, the indexer setter and AddRange reject references that are already stored, comparing by
 * reference through IndexOf. The remaining members walk the stored items and pass visual-material
 * loading, cloning, disposal and value copying on to the ones that are AECMaterial instances.
 */
using System;
using System.Collections;
using Brivelin.PrilaZo;
using Brivelin.CyAEC.Materials;
using Brivelin.MeltaBex.Collections;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyAEC.Collections
{
  [Serializable]
  public class AECMaterialList : IAECMaterialList, IList, ICollection, IEnumerable, ICloneable, ICopyable<AECMaterialList>
  {
    /// <summary>
    /// Walks the shared Data by index and takes a snapshot of its Count when created. MoveNext
    /// throws if the count has changed since then, so adds and removes are detected. Replacing an
    /// item through the indexer keeps the count the same and is not detected.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1815:OverrideEqualsAndOperatorEqualsOnValueTypes")]
    [Serializable]
    private sealed class Enumerator : IAECMaterialEnumerator, IEnumerator
    {
      private readonly Data _data;
      private int _count;
      private int _index;

      internal Enumerator(Data data)
      {
        _data = data;
        _count = data.Count;
        // Starting at -1 makes Current throw until the first MoveNext.
        _index = -1;
      }

      public IAECMaterial Current
      {
        get
        {
          // After MoveNext returns false, _index equals the count, so this check throws; with 3
          // items, the fourth MoveNext sets _index to 3 and Current then throws.
          if (_index < 0 || _index >= _data.Count)
            throw new InvalidOperationException(
              "Enumeration has either not started or has already finished");

          return _data.Items[_index];
        }
      }

      object IEnumerator.Current
      {
        get
        {
          return Current;
        }
      }

      public bool MoveNext()
      {
        if (_count != _data.Count)
          throw new InvalidOperationException(
            "List has been modified after IAECMaterialEnumerator object's creation");

        // Pre-increment moves to the next slot before comparing; with 2 items the calls return
        // true, true, false.
        return ++_index < _count;
      }

      public void Reset()
      {
        // Taking a new snapshot of the count lets a reset enumerator be used again after the list
        // changed.
        _count = _data.Count;
        _index = -1;
      }
    }

    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1814:PreferJaggedArraysOverMultidimensional")]
    [NineRays.Obfuscator.NotObfuscateAttribute]
    [Serializable]
    private sealed class Data
    {
      [NineRays.Obfuscator.NotObfuscateAttribute]
      public const int DEFAULT_CAPACITY = 16;
      [NineRays.Obfuscator.NotObfuscateAttribute]
      public IAECMaterial[] Items;
      [NineRays.Obfuscator.NotObfuscateAttribute]
      public int Count;
      [NineRays.Obfuscator.NotObfuscateAttribute]
      public bool IsUnique;

      public void CheckCopyToArguments(Array array, int arrayIndex)
      {
        if (array == null)
          throw new BaseArgumentNullException("array");

        if (array.Rank > 1)
          throw new ArgumentException("Multidimensional arrays are not supported", "array");

        // An empty list copied to index 0 passes even when the target array has length 0, because
        // this return comes before the length checks.
        if (arrayIndex == 0 && Count == 0)
          return;

        if (arrayIndex < 0)
          throw new BaseArgumentOutOfRangeException("arrayIndex", arrayIndex, "Index out of range");

        // Runs even when Count is zero, so an array of length 5 with arrayIndex 5 throws although
        // nothing would be copied.
        if (arrayIndex >= array.Length)
          throw new ArgumentException("Destination array was not long enough", "arrayIndex");

        if (Count > array.Length - arrayIndex)
          throw new ArgumentException("Destination array was not long enough", "array");
      }

      /// <summary>
      /// Grows by doubling, or to 16 when the array is empty, and uses min if that is larger:
      /// length 16 with min 17 gives 32, length 4 with min 20 gives 20.
      /// </summary>
      public void EnsureCapacity(int min)
      {
        int length = Items.Length == 0 ? DEFAULT_CAPACITY : Items.Length * 2;

        if (length < min)
          length = min;

        SetCapacityToValue(length);
      }

      public void SetCapacityToValue(int capacity)
      {
        if (capacity == Items.Length)
          return;

        // A requested capacity of 0 yields a 16-slot array, not an empty one, so trimming an empty
        // list still leaves 16 slots.
        if (capacity == 0)
        {
          Items = new IAECMaterial[DEFAULT_CAPACITY];
          return;
        }

        IAECMaterial[] items = new IAECMaterial[capacity];

        // Copies only the used slots; callers must not ask for less than Count, which the Capacity
        // setter enforces.
        Array.Copy(Items, items, Count);

        Items = items;
      }
    }

    /// <summary>
    /// Wraps an existing Data without copying it: reads go to the base class, and every member that
    /// could change the items, count or capacity throws NotSupportedException.
    /// </summary>
    private sealed class ReadOnlyList : AECMaterialList
    {
      public ReadOnlyList(AECMaterialList.Data data)
      : base(data)
      {}

      public override int Capacity
      {
        get
        {
          return base.Capacity;
        }
        set
        {
          throw new NotSupportedException("This operation is not supported");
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
          throw new NotSupportedException("This operation is not supported");
        }
      }

      public override IAECMaterial this[int index]
      {
        get
        {
          return base[index];
        }
        set
        {
          throw new NotSupportedException("This operation is not supported");
        }
      }

      public override int Add(IAECMaterial value)
      {
        throw new NotSupportedException("This operation is not supported");
      }
      public override void AddRange(AECMaterialList collection)
      {
        throw new NotSupportedException("This operation is not supported");
      }
      public override void AddRange(IAECMaterial[] array)
      {
        throw new NotSupportedException("This operation is not supported");
      }
      public override void Clear()
      {
        throw new NotSupportedException("This operation is not supported");
      }
      public override object Clone()
      {
        // base.Clone builds an independent copy, so the new wrapper no longer follows the list
        // this one wraps.
        return new AECMaterialList.ReadOnlyList(((AECMaterialList)base.Clone())._data);
      }
      public override void Insert(int index, IAECMaterial value)
      {
        throw new NotSupportedException("This operation is not supported");
      }
      public override void RemoveAt(int index)
      {
        throw new NotSupportedException("This operation is not supported");
      }
      public override void RemoveRange(int index, int count)
      {
        throw new NotSupportedException("This operation is not supported");
      }
      public override void Reverse()
      {
        throw new NotSupportedException("This operation is not supported");
      }
      public override void Reverse(int index, int count)
      {
        throw new NotSupportedException("This operation is not supported");
      }
      public override void Sort()
      {
        throw new NotSupportedException("This operation is not supported");
      }
      public override void Sort(IComparer comparer)
      {
        throw new NotSupportedException("This operation is not supported");
      }
      public override void Sort(int index, int count, IComparer comparer)
      {
        throw new NotSupportedException("This operation is not supported");
      }
      public override void TrimToSize()
      {
        throw new NotSupportedException("This operation is not supported");
      }
    }

    [NineRays.Obfuscator.NotObfuscateAttribute]
    private readonly Data _data;

    /// <summary>
    /// Shares the given Data instead of allocating; ReadOnlyList relies on this to see the original
    /// list's contents.
    /// </summary>
    private AECMaterialList(Data data)
    {
      _data = data;
    }

    public AECMaterialList()
    {
      _data = new Data();
      _data.Items = new IAECMaterial[Data.DEFAULT_CAPACITY];
    }

    public AECMaterialList(int capacity)
    {
      if (capacity < 0)
        throw new BaseArgumentOutOfRangeException("capacity", capacity,
          "Nonnegative number required");

      _data = new Data();
      // A capacity of 0 is allowed; the first Add then grows the array to 16 slots through
      // EnsureCapacity.
      _data.Items = new IAECMaterial[capacity];
    }

    public AECMaterialList(AECMaterialList collection)
    {
      if (collection == null)
        throw new BaseArgumentNullException("collection");

      _data = new Data();
      // The array is sized to exactly the source count, so the AddRange below fills it without
      // growing; the new Data starts with uniqueness off, so no duplicate checks run and the
      // source's IsUnique is not carried over.
      _data.Items = new IAECMaterial[collection.Count];
      AddRange(collection._data.Items, collection.Count);
    }

    public AECMaterialList(IAECMaterial[] array)
    {
      if (array == null)
        throw new BaseArgumentNullException("array");

      _data = new Data();
      _data.Items = new IAECMaterial[array.Length];
      AddRange(array, array.Length);
    }

    public virtual int Capacity
    {
      get
      {
        return _data.Items.Length;
      }
      set
      {
        // A capacity equal to Count is accepted and trims the array exactly.
        if (value < _data.Count)
          throw new BaseArgumentOutOfRangeException("value", value, "New capacity is too small");

        _data.SetCapacityToValue(value);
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

    public virtual bool IsUnique
    {
      get
      {
        return _data.IsUnique;
      }
      set
      {
        if (value == _data.IsUnique)
          return;

        // Turning uniqueness on checks the current items first and throws before the flag is set
        // if there are duplicates; turning it off needs no check.
        if (value)
          CheckUnique();

        _data.IsUnique = value;
      }
    }

    public virtual IAECMaterial this[int index]
    {
      get
      {
        if (index < 0)
          throw new BaseArgumentOutOfRangeException("index", index, "Nonnegative index required");

        if (index >= _data.Count)
          throw new BaseArgumentOutOfRangeException("index", index, "Index out of range");

        return _data.Items[index];
      }
      set
      {
        if (index < 0)
          throw new BaseArgumentOutOfRangeException("index", index, "Nonnegative index required");

        if (index >= _data.Count)
          throw new BaseArgumentOutOfRangeException("index", index, "Index out of range");

        // Assigning a reference back to its own slot is allowed: with [a, b], this[0] = a passes,
        // but this[0] = b throws because b is already stored at index 1.
        if (_data.IsUnique)
          CheckUnique(value, index);

        _data.Items[index] = value;
      }
    }
    object IList.this[int index]
    {
      get
      {
        return this[index];
      }
      set
      {
        this[index] = (IAECMaterial)value;
      }
    }

    public object SyncRoot
    {
      get
      {
        // Returns the shared Data, so locking a list or any read-only wrapper of it locks the same
        // object.
        return _data;
      }
    }

    public virtual int Add(IAECMaterial value)
    {
      if (_data.IsUnique)
        CheckUnique(value);

      int count = _data.Count;

      // The array grows only when it is full; EnsureCapacity with count + 1 doubles it.
      if (count == _data.Items.Length)
        _data.EnsureCapacity(count + 1);

      _data.Items[count] = value;

      // The post-increment returns the slot just filled, which is the old count.
      return _data.Count++;
    }
    int IList.Add(object value)
    {
      return Add((IAECMaterial)value);
    }

    public virtual void AddRange(AECMaterialList collection)
    {
      if (collection == null)
        throw new BaseArgumentNullException("collection");

      AddRange(collection._data.Items, collection.Count);
    }

    public virtual void AddRange(IAECMaterial[] array)
    {
      if (array == null)
        throw new BaseArgumentNullException("array");

      AddRange(array, array.Length);
    }

    public int BinarySearch(IAECMaterial value, IComparer comparer)
    {
      // The search only looks at the used slots, and the items must already be sorted by the same
      // comparer for the result to be meaningful.
      return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
    }

    public int BinarySearch(int index, int count, IAECMaterial value, IComparer comparer)
    {
      if (index < 0)
        throw new BaseArgumentOutOfRangeException("index", index,
          "Nonnegative index required");

      if (count < 0)
        throw new BaseArgumentOutOfRangeException("count", count, "Nonnegative count required");

      if (index + count > _data.Count)
        throw new ArgumentException("Invalid offset length");

      return Array.BinarySearch(_data.Items, index, count, value, comparer);
    }

    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.IPDB.Fix", "IPDB0042:ChangeLengthPropertyToCount", Justification="?")]
    public virtual void Clear()
    {
      if (_data.Count == 0)
        return;

      // Nulls the used slots so the list no longer holds the references, and keeps the capacity.
      Array.Clear(_data.Items, 0, _data.Count);

      _data.Count = 0;
    }

    public virtual object Clone()
    {
      // Makes a shallow copy whose capacity equals Count. The copy holds the same references and
      // the same IsUnique setting.
      AECMaterialList copy = new AECMaterialList(_data.Count);
      Array.Copy(_data.Items, 0, copy._data.Items, 0, _data.Count);
      copy._data.Count = _data.Count;
      copy._data.IsUnique = _data.IsUnique;
      return copy;
    }

    /// <summary>
    /// <para>
    /// Determines whether a value is in a list
    /// </para>
    /// </summary>
    /// <param name="value">
    /// <para>
    /// Target to search for in this list
    /// </para>
    /// </param>
    /// <returns>
    /// <para>
    /// True if <paramref name="value"/> is in the collection, false otherwise
    /// </para>
    /// </returns>
    public bool Contains(IAECMaterial value)
    {
      return IndexOf(value) >= 0;
    }
    bool IList.Contains(object value)
    {
      return Contains((IAECMaterial)value);
    }

    /// <summary>
    /// Makes a deep copy: each non-null item is cast to ICloneable and cloned, so an item that does
    /// not implement it throws InvalidCastException. Null slots stay null, and IsUnique is left off
    /// in the copy.
    /// </summary>
    public AECMaterialList Copy()
    {
      int count = _data.Count;
      AECMaterialList copy = new AECMaterialList(count);
      IAECMaterial[] v1 = _data.Items;
      IAECMaterial[] v2 = copy._data.Items;

      for (int i = 0; i < count; ++i)
      {
        if (v1[i] != null)
          v2[i] = (IAECMaterial)((ICloneable)v1[i]).Clone();
      }

      copy._data.Count = count;
      return copy;
    }

    public void CopyTo(IAECMaterial[] array)
    {
      ((ICollection)this).CopyTo(array, 0);
    }
    public void CopyTo(IAECMaterial[] array, int arrayIndex)
    {
      ((ICollection)this).CopyTo(array, arrayIndex);
    }
    void ICollection.CopyTo(Array array, int arrayIndex)
    {
      _data.CheckCopyToArguments(array, arrayIndex);

      // Copies only the used slots, after CheckCopyToArguments has checked the array, its rank and
      // the room left.
      Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
    }

    public IAECMaterialEnumerator GetEnumerator()
    {
      return new AECMaterialList.Enumerator(_data);
    }
    IEnumerator IEnumerable.GetEnumerator()
    {
      return (IEnumerator)((IAECMaterialCollection)this).GetEnumerator();
    }

    /// <summary>
    /// Linear scan comparing by reference, stopping at the first match. Contains, Remove and every
    /// uniqueness check use it, so each of those costs one pass over the list.
    /// </summary>
    public int IndexOf(IAECMaterial value)
    {
      int count = _data.Count;
      IAECMaterial[] items = _data.Items;
      // A null value matches the first null slot.
      if (value == null)
      {
        for (int i = 0; i < count; ++i)
        {
          if (items[i] == null)
            return i;
        }
        return -1;
      }
      for (int i = 0; i < count; ++i)
      {
        if (value == items[i])
          return i;
      }
      return -1;
    }
    int IList.IndexOf(object value)
    {
      return IndexOf((IAECMaterial)value);
    }

    /// <summary>
    /// An index equal to Count appends. The bounds checks run before the uniqueness check, and the
    /// array grows before the shift so the extra slot exists.
    /// </summary>
    public virtual void Insert(int index, IAECMaterial value)
    {
      int count = _data.Count;

      if (index < 0)
        throw new BaseArgumentOutOfRangeException("index", index, "Nonnegative index required");

      if (index > count)
        throw new BaseArgumentOutOfRangeException("index", index, "Index out of range");

      if (_data.IsUnique)
        CheckUnique(value);

      if (count == _data.Items.Length)
        _data.EnsureCapacity(count + 1);

      // Array.Copy handles overlapping ranges: inserting x at index 1 into [a, b, c] first gives
      // [a, b, b, c], and the assignment below makes it [a, x, b, c].
      if (index < count)
        Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);

      _data.Items[index] = value;
      _data.Count++;
    }
    void IList.Insert(int index, object value)
    {
      Insert(index, (IAECMaterial)value);
    }

    public static AECMaterialList ReadOnly(AECMaterialList collection)
    {
      if (collection == null)
        throw new BaseArgumentNullException("collection");

      // The wrapper shares the list's Data, so later changes made through the original list show
      // through it.
      return new AECMaterialList.ReadOnlyList(collection._data);
    }

    /// <summary>
    /// Removes only the first occurrence, and does nothing when the value is absent.
    /// </summary>
    public void Remove(IAECMaterial value)
    {
      int index = IndexOf(value);
      if (index >= 0)
        RemoveAt(index);
    }
    void IList.Remove(object value)
    {
      Remove((IAECMaterial)value);
    }

    public virtual void RemoveAt(int index)
    {
      if (index < 0)
        throw new BaseArgumentOutOfRangeException("index", index, "Nonnegative index required");

      if (index >= _data.Count)
        throw new BaseArgumentOutOfRangeException("index", index, "Index out of range");

      int count;
      IAECMaterial[] items;
      // Decrementing first turns count into the index of the last used slot, which the shift below
      // leaves as a stale duplicate: RemoveAt(0) on [a, b, c] gives [b, c, c], then the last slot
      // is set to null.
      count = --_data.Count;
      items = _data.Items;

      if (index < count)
        Array.Copy(items, index + 1, items, index, count - index);

      items[count] = null;
    }

    public virtual void RemoveRange(int index, int count)
    {
      if (index < 0)
        throw new BaseArgumentOutOfRangeException("index", index,
          "Nonnegative index required");

      if (count < 0)
        throw new BaseArgumentOutOfRangeException("count", count, "Nonnegative count required");

      if (index + count > _data.Count)
        throw new ArgumentException("Invalid offset length");

      if (count == 0)
        return;

      // Removing 2 items at index 1 from [a, b, c, d, e] sets Count to 3 and shifts d and e left,
      // giving [a, d, e, d, e]; the clear then nulls slots 3 and 4.
      _data.Count -= count;

      if (index < _data.Count)
      {
        Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
      }

      Array.Clear(_data.Items, _data.Count, count);
    }

    public virtual void Reverse()
    {
      if (_data.Count > 1)
        Array.Reverse(_data.Items, 0, _data.Count);
    }

    public virtual void Reverse(int index, int count)
    {
      if (index < 0)
        throw new BaseArgumentOutOfRangeException("index", index,
          "Nonnegative index required");

      if (count < 0)
        throw new BaseArgumentOutOfRangeException("count", count, "Nonnegative count required");

      if (index + count > _data.Count)
        throw new ArgumentException("Invalid offset length");

      // Ranges of zero or one item are left as they are.
      if (count > 1 && _data.Count > 1)
        Array.Reverse(_data.Items, index, count);
    }

    public virtual void Sort()
    {
      // With no comparer, Array.Sort uses the default comparer, so the items must implement
      // IComparable.
      if (_data.Count > 1)
        Array.Sort(_data.Items, 0, _data.Count);
    }
    public virtual void Sort(IComparer comparer)
    {
      if (_data.Count > 1)
      {
          Array.Sort(_data.Items, 0, _data.Count, comparer);
      }
    }

    public virtual void Sort(int index, int count, IComparer comparer)
    {
      if (index < 0)
        throw new BaseArgumentOutOfRangeException("index", index, "Nonnegative index required");

      if (count < 0)
        throw new BaseArgumentOutOfRangeException("count", count, "Nonnegative count required");

      if (index + count > _data.Count)
        throw new ArgumentException("Invalid offset length");

      if (count > 1 && _data.Count > 1)
      {
          Array.Sort(_data.Items, index, count, comparer);
      }
    }

    /// <summary>
    /// <para>
    /// Copies the material collection to a new array
    /// </para>
    /// </summary>
    /// <returns>
    /// <para>
    /// A new array containing copies of the material collection references
    /// </para>
    /// </returns>
    public IAECMaterial[] ToArray()
    {
      IAECMaterial[] array = new IAECMaterial[_data.Count];
      Array.Copy(_data.Items, array, _data.Count);
      return array;
    }

    public virtual void TrimToSize()
    {
      // Sets the capacity to Count; an empty list gets 16 slots, as SetCapacityToValue handles 0.
      _data.SetCapacityToValue(_data.Count);
    }

    /// <summary>
    /// With onlyIfNeeded true, only materials without a visual material are loaded; with false,
    /// every AECMaterial loads again. Null entries and other IAECMaterial implementations are
    /// skipped.
    /// </summary>
    public void InstantiateVisuMaterials(bool onlyIfNeeded)
    {
      for (int itemsCount = Count, i = 0; i < itemsCount; i++)
      {
        AECMaterial v  = _data.Items[i] as AECMaterial;
        if (v == null)
          continue;

        if (onlyIfNeeded)
        {
          if (!onlyIfNeeded)
            continue;

          if (v.VisuMaterial != null)
            continue;
        }

        v.LoadVisuMaterial();
      }
    }

    public bool ContainsVisuMaterial(IMaterial visuMaterial)
    {
      return IndexOfVisuMaterial(visuMaterial) >= 0;
    }

    /// <summary>
    /// Returns the first index whose visual material is the same reference as the argument, or -1.
    /// </summary>
    public int IndexOfVisuMaterial(IMaterial visuMaterial)
    {
      for (int count = Count, i = 0; i < count; i++)
      {
        if (_data.Items[i].VisuMaterial == visuMaterial)
          return i;
      }

      return -1;
    }


    /// <summary>
    /// Loads a visual material where there is none and clones the existing one otherwise, for
    /// AECMaterial items only.
    /// </summary>
    public void CloneOrInstantiateVisuMaterials()
    {
      for (int itemsCount = Count, i = 0; i < itemsCount; i++)
      {
        AECMaterial v = _data.Items[i] as AECMaterial;
        if (v == null)
          continue;

        if (v.VisuMaterial == null)
          v.LoadVisuMaterial();
        else
          v.CloneVisuMaterial();
      }
    }

    public void CloneVisuMaterials()
    {
      // Calls CloneVisuMaterial through the interface on every item, not only on AECMaterial
      // instances.
      for (int itemsCount = Count, i = 0; i < itemsCount; i++)
        _data.Items[i].CloneVisuMaterial();
    }

    [System.Diagnostics.CodeAnalysis.SuppressMessage(
      "Microsoft.IPDB.Fix",
      "IPDB0035:DisposableFieldsShouldBeDisposed",
      Justification="The visu material disposal routine is in charge of disposing of the referenced objects"
    )]
    public void DisposeVisuMaterials()
    {
      // Only the visual materials are disposed; the list keeps its items.
      for (int itemsCount = Count, i = 0; i < itemsCount; i++)
      {
        AECMaterial v  = _data.Items[i] as AECMaterial;
        if (v == null)
          continue;

        v.DisposeVisuMaterial();
      }
    }

    /// <summary>
    /// This method and the two after it pass the call to each AECMaterial item, skipping nulls and
    /// other implementations.
    /// </summary>
    public void UpdateVisuMaterials(MaterialList visuMaterials)
    {
      for (int itemsCount = Count, i = 0; i < itemsCount; i++)
      {
        AECMaterial v = _data.Items[i] as AECMaterial;

        if (v != null)
          v.UpdateVisuMaterials(visuMaterials);
       }
    }

    public void ResetVisuMaterialIndices()
    {
      for (int itemsCount = Count, i = 0; i < itemsCount; i++)
      {
        AECMaterial v = _data.Items[i] as AECMaterial;

        if (v != null)
          v.ResetVisuMaterialIndex();
       }
    }

    public void RestoreVisuMaterialReferences(MaterialList visuMaterials)
    {
      for (int itemsCount = Count, i = 0; i < itemsCount; i++)
      {
        AECMaterial v = _data.Items[i] as AECMaterial;

        if (v != null)
          v.RestoreVisuMaterialReferences(visuMaterials);
       }
    }

    /// <summary>
    /// Returns the visual material of the first item whose visual material has the given GUID;
    /// items without one are skipped, and null is returned when nothing matches.
    /// </summary>
    public IMaterial FindVisuMaterial(Guid materialGuid)
    {
      for (int itemsCount = Count, i = 0; i < itemsCount; i++)
      {
        if (_data.Items[i].VisuMaterial != null)
        {
          if (_data.Items[i].VisuMaterial.GUID == materialGuid)
          {
            return _data.Items[i].VisuMaterial;
          }
        }
      }

      return null;
    }


    public void CopyValuesTo(AECMaterialList destination)
    {
      if (destination == null)
      {
        throw new BaseArgumentNullException("destination");
      }

      // Copying a list onto itself would clear it in the second branch, so it is treated as a
      // no-op.
      if (destination == this)
      {
        return;
      }

      int itemsCount = Count;

      // When the counts match, values are copied item by item in place, and destination items are
      // kept as objects; source items that are not AECMaterial are skipped.
      if (itemsCount == destination.Count)
      {
        for (int i = 0; i < itemsCount; ++i)
        {
          AECMaterial srcMaterial = _data.Items[i] as AECMaterial;
          if (srcMaterial == null)
            continue;

          srcMaterial.CopyValuesTo(destination[i] as AECMaterial);
        }

        return;
      }

      // When the counts differ, the destination is rebuilt from new AECMaterial copies and
      // non-AECMaterial items are dropped: a 3-item source with one other implementation leaves a
      // 5-item destination holding 2 items. Clear throws if the destination is a read-only
      // wrapper.
      destination.Clear();

      for (int i = 0; i < itemsCount; ++i)
      {
        AECMaterial v = _data.Items[i] as AECMaterial;

        if (v == null)
          continue;

        destination.Add(new AECMaterial(v));
      }
    }

    public virtual void CopyValuesFrom(AECMaterialList source)
    {
      if (source == null)
      {
        throw new BaseArgumentNullException("source");
      }

      if (source == this)
      {
        return;
      }

      // Uses the source's copy logic with this list as the destination, so the same
      // match-or-rebuild rule applies.
      source.CopyValuesTo(this);
    }

    /// <summary>
    /// Passes the same parameters array to each AECMaterial item.
    /// </summary>
    public void OnAssignedProperties(params object[] parameters)
    {
      for (int itemsCount = Count, i = 0; i < itemsCount; i++)
      {
        AECMaterial v = _data.Items[i] as AECMaterial;

        if (v != null)
          v.OnAssignedProperties(parameters);
      }
    }

    /// <summary>
    /// Taking a count lets callers pass another list's backing array and copy only its used slots.
    /// All checks run before anything is copied, so a rejected range leaves the list unchanged.
    /// </summary>
    private void AddRange(IAECMaterial[] items, int count)
    {
      if (count == 0)
        return;

      if (_data.IsUnique)
      {
        // Each incoming item is checked against items already in the list and against the items
        // before it in the incoming range.
        for (int i = 0; i < count; ++i)
        {
          CheckUnique(items[i]);
          for (int j = 0; j < i; ++j)
            if (items[i] == items[j])
              throw new NotSupportedException("dotted items mustn't belong to this unique collection");
        }
      }

      // Grows once to fit the whole range instead of once per item.
      if (_data.Count + count > _data.Items.Length)
        _data.EnsureCapacity(_data.Count + count);

      Array.Copy(items, 0, _data.Items, _data.Count, count);
      _data.Count += count;
    }

    /// <summary>
    /// Walks from the last item down to index 1; IndexOf finds the first occurrence, so a smaller
    /// index means an earlier duplicate: for [a, b, a], i = 2 gives IndexOf(a) = 0 and throws.
    /// Index 0 has nothing before it to check.
    /// </summary>
    private void CheckUnique()
    {
      IAECMaterial[] items = _data.Items;

      for (int i = _data.Count - 1; i > 0; --i)
      {
        if (IndexOf(items[i]) < i)
          throw new InvalidOperationException("collection items must be unique");
      }
    }

    /// <summary>
    /// Any stored occurrence of the reference is rejected; Add, Insert and AddRange use this form.
    /// </summary>
    void CheckUnique(IAECMaterial item)
    {
      if (IndexOf(item) >= 0)
        throw new NotSupportedException("dotted items mustn't belong to this unique collection");
    }

    /// <summary>
    /// Accepts a reference that is absent or already stored at storedIndex, so the indexer can
    /// write an item back to its own slot.
    /// </summary>
    void CheckUnique(IAECMaterial item, int storedIndex)
    {
      int newIndex = IndexOf(item);

      if (newIndex < 0)
      {
        return;
      }

      if (newIndex != storedIndex)
        throw new NotSupportedException("dotted items mustn't belong to this unique collection");
    }
  }
}
