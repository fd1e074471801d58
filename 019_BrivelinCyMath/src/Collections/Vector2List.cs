using System;
using System.Collections;
using System.Diagnostics;
using System.Collections.Generic;
using System.Drawing;

using NineRays.Obfuscator;

using Brivelin.PrilaZo;

using Brivelin.CyMath.Geo2D;

namespace Brivelin.CyMath.Collections
{
  /// <summary>
  ///  Represents a strongly typed list of Vector2s that can be accessed by index.
  ///  Provides methods to search, sort, and manipulate lists.
  /// </summary>
  /// <remarks>Based on the implementation of the Microsoft .Net Framework ArrayList class</remarks>
  [Serializable()]
  public class Vector2List : IVector2List, IVector2Collection, IList, ICollection, IEnumerable, ICloneable
  {
    #region Fields

    [NotObfuscateAttribute()]
    private readonly Data _data;

    #endregion Fields

    #region Constructors

    /// <summary>
    /// Used by the read-only wrapper to share an existing Data instance instead of allocating a new
    /// one.
    /// </summary>
    private Vector2List(Data data)
    {
      this._data = data;
    }

    /// <summary>
    ///  Initializes a new instance of the <see cref="Brivelin.CyMath.Collections.Vector2List"/> class that is empty
    ///  and has the default initial capacity.
    /// </summary>
    public Vector2List()
    {
      this._data = new Data();
      this._data.Items = new Vector2[Data.DefaultCapacity];
    }

    /// <summary>
    ///  Initializes a new instance of the <see cref="Brivelin.CyMath.Collections.Vector2List"/> class that is empty
    ///  and has the specified initial capacity.
    /// </summary>
    /// <param name="capacity">>The number of elements that the new list can initially store.</param>
    public Vector2List(int capacity)
    {
      if (capacity < 0)
        throw new BaseArgumentOutOfRangeException("capacity", capacity, "GreaterOrEqualZero");
      this._data = new Data();
      this._data.Items = new Vector2[capacity];
    }

    /// <summary>
    ///  Initializes a new instance of the <see cref="Brivelin.CyMath.Collections.Vector2List"/> class that contains
    ///  elements copied from the specified collection and has sufficient capacity
    ///  to accommodate the number of elements copied.
    /// </summary>
    /// <param name="collection">>The collection whose elements are copied to the new list.</param>
    public Vector2List(Vector2List collection)
    {
      if (collection == null)
        throw new BaseArgumentNullException("collection");
      this._data = new Data();
      this._data.Items = new Vector2[collection.Count];
      // Copies only the first Count items of the source's internal array, not its spare capacity.
      AddRange(collection._data.Items, collection.Count);
    }

    /// <summary>
    ///  Initializes a new instance of the <see cref="Brivelin.CyMath.Collections.Vector2List"/> class that contains
    ///  elements copied from the specified collection and has sufficient capacity
    ///  to accommodate the number of elements copied.
    /// </summary>
    /// <param name="array">>The collection whose elements are copied to the new list.</param>
    public Vector2List(Vector2[] array)
    {
      if (array == null)
        throw new BaseArgumentNullException("array");
      this._data = new Data();
      this._data.Items = new Vector2[array.Length];
      AddRange(array, array.Length);
    }

    #endregion Constructors

    #region ICollection

    /// <summary>
    ///  Gets or sets the number of elements that the <see cref="Brivelin.CyMath.Collections.Vector2List"/> can contain.
    /// </summary>
    /// <value>The number of elements that the list can contain.</value>
    public virtual int Capacity
    {
      get
      {
        return this._data.Items.Length;
      }

      set
      {
        if (value < this._data.Count)
        {
          throw new BaseArgumentOutOfRangeException("value", value, "SmallCapacity");
        }
        this._data.Alloc(value);
      }
    }

    public virtual Vector2 this [int index]
    {
      get
      {
        if (index < 0)
          throw new BaseArgumentOutOfRangeException("index", index, "GreaterOrEqualZero");
        if (index >= this._data.Count)
          throw new BaseArgumentOutOfRangeException("index", index, "GreaterThanArrayCount");
        return this._data.Items[index];
      }
      set
      {
        if (index < 0)
          throw new BaseArgumentOutOfRangeException("index", index, "GreaterOrEqualZero");
        if (index >= this._data.Count)
          throw new BaseArgumentOutOfRangeException("index", index, "GreaterThanArrayCount");
        // In unique mode the new value may equal only the element it replaces.
        if (this._data.IsUnique)
          CheckValue(value, index);
        this._data.Items[index] = value;
      }
    }

    /// <summary>
    ///  Gets the number of elements actually contained in the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    public int Count
    {
      get
      {
        return this._data.Count;
      }
    }

    /// <summary>
    ///  Gets a value indicating whether the <see cref="Brivelin.CyMath.Collections.Vector2List"/> has a fixed size.
    /// </summary>
    /// <value><see langword="false"/>, unless the list is a read-only wrapper.</value>
    public virtual bool IsFixedSize
    {
      get
      {
        return false;
      }
    }

    /// <summary>
    ///  Gets a value indicating whether the <see cref="Brivelin.CyMath.Collections.Vector2List"/> is read-only.
    /// </summary>
    /// <value><see langword="false"/>, unless the list is a read-only wrapper.</value>
    public virtual bool IsReadOnly
    {
      get
      {
        return false;
      }
    }

    /// <summary>
    ///  Gets a value indicating whether the <see cref="Brivelin.CyMath.Collections.Vector2List"/> is synchronized (thread-safe).
    /// </summary>
    /// <value><see langword="false"/>, in all cases.</value>
    public bool IsSynchronized
    {
      get
      {
        return false;
      }
    }

    /// <summary>
    ///  Gets or sets a value that indicates the whether the <see cref="Brivelin.CyMath.Collections.Vector2List"/>
    ///  items are unique, i.e. contain no duplicates.
    ///  If the list contains duplicates when setting the property to true, an exception
    ///  will be thrown.
    /// </summary>
    public virtual bool IsUnique
    {
      get
      {
        return this._data.IsUnique;
      }
      set
      {
        if (value == this._data.IsUnique)
        {
          return;
        }
        if (value)
        {
          this.CheckDuplicates();
        }
        this._data.IsUnique = value;
      }
    }

    /// <summary>
    ///  Gets an object that can be used to synchronize access to the
    ///  <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    /// <value>An object that can be used to synchronize access to the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.</value>
    public object SyncRoot
    {
      get
      {
        return this._data;
      }
    }

    #endregion ICollection

    #region IList

    object IList.this[int index]
    {
      get
      {
        return this[index];
      }
      set
      {
        this[index] = (Vector2) value;
      }
    }

    /// <summary>
    ///  Adds an object to the end of the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    /// <param name="value">The Vector2 to be added to the end of the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.</param>
    public virtual int Add(Vector2 value)
    {
      if (this._data.IsUnique)
        CheckValue(value);
      int index = this._data.Count;
      // Grows only when the array is full; EnsureCapacity then at least doubles it.
      if (index == this._data.Items.Length)
      {
        this._data.EnsureCapacity(index + 1);
      }
      this._data.Items[index] = value;
      // Returns the index the value was stored at, because the post-increment yields the old
      // count.
      return this._data.Count++;
    }

    int IList.Add(object value)
    {
      return Add((Vector2) value);
    }

    /// <summary>
    ///  Adds the elements of an vector2 list to the end of the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    /// <param name="collection">The <see cref="Brivelin.CyMath.Collections.Vector2List"/> whose elements should
    ///  be added to the end of the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.</param>
    public virtual void AddRange(Vector2List collection)
    {
      if (collection == null)
        throw new BaseArgumentNullException("collection");
      AddRange(collection._data.Items, collection.Count);
    }

    /// <summary>
    ///  Adds the elements of an Vector2 array to the end of the list
    /// </summary>
    /// <param name="array">An <see cref="Brivelin.CyMath.Collections.Vector2"/> array containing Vector2 to add</param>
    public virtual void AddRange(Vector2[] array)
    {
      if (array == null)
        throw new BaseArgumentNullException("array");
      AddRange(array, array.Length);
    }

    /// <summary>
    ///  Searches the entire sorted <see cref="Brivelin.CyMath.Collections.Vector2List"/> for a specific
    ///  element.
    /// </summary>
    /// <remarks>
    ///  If an elements is found multiple times in the list, there is no guarantee which index
    ///  of the this element will be returned
    /// </remarks>
    /// <param name="value">The <see cref="System.Object"/> to locate.
    ///  The value can be <see langword="null"/> for reference types.</param>
    /// <returns>The zero-based index of value in the sorted <see cref="Brivelin.CyMath.Collections.Vector2List"/>, if
    ///  value is found; otherwise, a negative number that is the bitwise complement
    ///  of the index of the next element that is larger than value or, if there is
    ///  no larger element, the bitwise complement of <see cref="Brivelin.CyMath.Collections.Vector2List.Count"/></returns>
    ///  <remarks>
    ///   Comparisons are done using the equality and less-than operators of Vector2
    ///  </remarks>
    public int BinarySearch(Vector2 value)
    {
      // An empty list returns -1, which is ~0, the insertion point at the front.
      if (_data.Count == 0)
        return -1;
      int mid;
      int first = 0;
      int last = _data.Count - 1;
      Vector2[] array = this._data.Items;
      // A null search value assumes nulls sort first, so only the left half is ever searched.
      if ((object)value == null)
      {
        do
        {
          // Shifting halves the sum; first and last stay below Count, so the sum fits in an int
          // for any valid array length.
          mid = (first + last) >> 1;
          if ((object)array[mid] == null)
            return mid;
          last = mid - 1;
        }
        while (first <= last);
        return ~first;
      }

      do
      {
        mid = (first + last) >> 1;
        if (value == array[mid])
          return mid;
        if (value < array[mid])
        {
          last = mid - 1;
        }
        else
        {
          first = mid + 1;
        }
      } while (first <= last);
      return ~first;
    }

    /// <summary>
    ///  Searches the entire sorted <see cref="Brivelin.CyMath.Collections.Vector2List"/> for an element using
    ///  the specified comparer and returns the zero-based index of the element.
    /// </summary>
    /// <param name="value">The <see cref="System.Object"/> to locate. The value can be null for reference types.</param>
    /// <param name="comparer">The <see cref="System.Collections.IComparer"/> implementation to use when comparing elements.</param>
    /// <returns>The zero-based index of value in the sorted <see cref="Brivelin.CyMath.Collections.Vector2List"/>, if
    ///  value is found; otherwise, a negative number that is the bitwise complement
    ///  of the index of the next element that is larger than value or, if there is
    ///  no larger element, the bitwise complement of <see cref="Brivelin.CyMath.Collections.Vector2List.Count"/>.</returns>
    /// <exception cref="Brivelin.CyUtil.BaseInvalidOperationException">
    ///  <paramref name="value"/> is not of the same type as the elements of the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </exception>
    /// <exception cref="Brivelin.CyUtil.BaseArgumentException">
    ///  <paramref name="comparer"/> is <see langword="null"/> and <paramref name="value"/> is not an <see cref="System.IComparable"/>.</exception>
    /// <exception cref="Brivelin.CyUtil.BaseInvalidOperationException">
    ///  <paramref name="comparer"/> is <see langword="null"/>, and
    ///  <paramref name="value"/> or the elements of the <see cref="Brivelin.CyMath.Collections.Vector2List"/> do not implement
    ///  <see cref="System.IComparable"/>.
    /// </exception>
    public int BinarySearch(Vector2 value, IComparer comparer)
    {
      return Array.BinarySearch(this._data.Items, 0, this._data.Count, value, comparer);
    }

    /// <summary>
    ///  Searches a range of elements in the sorted <see cref="Brivelin.CyMath.Collections.Vector2List"/> for an element
    ///  using the specified comparer and returns the zero-based index of the element.
    /// </summary>
    /// <param name="index">The zero-based starting index of the range to search.</param>
    /// <param name="count">The length of the range to search.</param>
    /// <param name="value">>The value can be <see langword="null"/> for reference types.</param>
    /// <param name="comparer">The <see cref="System.Collections.IComparer"/> implementation to use when comparing elements.</param>
    /// <returns>The zero-based index of value in the sorted <see cref="Brivelin.CyMath.Collections.Vector2List"/>, if
    ///  value is found; otherwise, a negative number that is the bitwise complement
    ///  of the index of the next element that is larger than value or, if there is
    ///  no larger element, the bitwise complement of <see cref="Brivelin.CyMath.Collections.Vector2List.Count"/>.</returns>
    /// <exception cref="Brivelin.CyUtil.BaseInvalidOperationException">
    ///  <paramref name="value"/> is not of the same type as the elements of the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </exception>
    /// <exception cref="Brivelin.CyUtil.BaseArgumentException">
    ///  <paramref name="comparer"/> is <see langword="null"/> and <paramref name="value"/> is not an <see cref="System.IComparable"/>.
    /// </exception>
    /// <exception cref="Brivelin.CyUtil.BaseInvalidOperationException">
    ///  <paramref name="comparer"/> is <see langword="null"/>, and
    ///  <paramref name="value"/> or the elements of the <see cref="Brivelin.CyMath.Collections.Vector2List"/> do not implement
    ///  <see cref="System.IComparable"/>.
    /// </exception>
    public int BinarySearch(int index, int count, Vector2 value, IComparer comparer)
    {
      if (index < 0)
        throw new BaseArgumentOutOfRangeException("index", index, "GreaterOrEqualZero");
      if (count < 0)
        throw new BaseArgumentOutOfRangeException("count", count, "GreaterOrEqualZero");
      if (index + count > this._data.Count)
        throw new BaseArgumentException("InvalidOffsLen");
      return Array.BinarySearch(this._data.Items, index, count, value, comparer);
    }

    /// <summary>
    ///  Removes all elements from the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    public virtual void Clear()
    {
      if (this._data.Count == 0)
        return;
      Array.Clear(this._data.Items, 0, this._data.Count);
      this._data.Count = 0;
    }

    /// <summary>
    ///  Creates a shallow copy of the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    public virtual Object Clone()
    {
      // Clone copies references only, so both lists share the same Vector2 objects; use Copy for
      // independent points.
      Vector2List list = new Vector2List(this._data.Count);
      Array.Copy(this._data.Items, 0, list._data.Items, 0, this._data.Count);
      list._data.Count = this._data.Count;
      // The unique flag is carried over so the clone keeps the same insertion rules.
      list._data.IsUnique = this._data.IsUnique;
      return list;
    }

    /// <summary>
    ///  Determines whether an element is in the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    /// <param name="value">The <see cref="System.Object"/> to locate in the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    ///   The value can be <see langword="null"/> for reference types.
    ///  </param>
    /// <returns><see langword="true"/> if <paramref name="value"/> is found in the <see cref="Brivelin.CyMath.Collections.Vector2List"/>;
    ///  otherwise, <see langword="false"/>.</returns>
    public bool Contains(Vector2 value)
    {
      return IndexOf(value) >= 0;
    }

    bool IList.Contains(object value)
    {
      return Contains((Vector2) value);
    }

    /// <summary>
    ///  Copies all the elements of the current vector2 list to a new  <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    /// <returns>A <see cref="Brivelin.CyMath.Collections.Vector2List"/> containing copies of the elements of the
    ///  <see cref="Brivelin.CyMath.Collections.Vector2List"/>.</returns>
    public Vector2List Copy()
    {
      // The count is read once so the loop and the result agree even if Count is read again later.
      int count = this._data.Count; // get a local copy
      Vector2List result = new Vector2List(count);
      Vector2[] temp = this._data.Items;
      Vector2[] resultItems = result._data.Items;
      for (int i = 0; i < count; i++)
      {
        // Null slots stay null in the copy; every other point is cloned, so the result shares no
        // Vector2 objects with this list, unlike Clone.
        if ((object)temp[i] != null)
          resultItems[i] = (Vector2) temp[i].Clone();
      }
      result._data.Count = count;
      return result;
    }

    /// <summary>
    ///   Copies the entire <see cref="Brivelin.CyMath.Collections.Vector2List"/> to a one-dimensional
    ///   array.
    /// </summary>
    /// <param name="array">The target array.</param>
    public void CopyTo(Vector2[] array)
    {
      ((ICollection) this).CopyTo(array, 0);
    }

    /// <summary>
    ///   Copies the entire <see cref="Brivelin.CyMath.Collections.Vector2List"/> to a one-dimensional
    ///   array, starting at the specified index of the target array.
    /// </summary>
    /// <param name="array">The target array.</param>
    /// <param name="arrayIndex">The zero-based index in <paramref name="array"/> at which
    /// copying beings.</param>
    public void CopyTo(Vector2[] array, int arrayIndex)
    {
      ((ICollection) this).CopyTo(array, arrayIndex);
    }

    void ICollection.CopyTo(Array array, int arrayIndex)
    {
      this._data.CheckTargetArray(array, arrayIndex);
      Array.Copy(this._data.Items, 0, array, arrayIndex, this._data.Count);
    }

    /// <summary>
    ///  Returns an enumerator that can iterate through the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    public IVector2Enumerator GetEnumerator()
    {
      return new Enumerator(this._data);
    }

    IEnumerator IEnumerable.GetEnumerator()
    {
      return GetEnumerator();
    }

    /// <summary>
    ///  Searches for the specified element and returns the zero-based index of the
    ///  first occurrence within the entire <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    /// <param name="value">The <see cref="System.Object"/> to locate in the
    ///  <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// The value can be <see langword="null"/> for reference types.</param>
    /// <returns>The zero-based index of the first occurrence of value within the entire
    ///  <see cref="Brivelin.CyMath.Collections.Vector2List"/>, if found; otherwise, -1.</returns>
    public int IndexOf(Vector2 value)
    {
      int count = this._data.Count;
      Vector2[] array = this._data.Items;
      if ((object)value == null)
      {
        for (int i = 0; i < count; i++)
        {
          if ((object)array[i] == null)
            return i;
        }
        return -1;
      }
      for (int i = 0; i < count; i++)
      {
        if ( value == array[i] )
          return i;
      }
      return -1;
    }

    int IList.IndexOf(object value)
    {
      return IndexOf((Vector2) value);
    }

    /// <summary>
    ///  Inserts an element into the <see cref="Brivelin.CyMath.Collections.Vector2List"/> at the specified index.
    /// </summary>
    /// <param name="index">The zero-based index at which value should be inserted.</param>
    /// <param name="value">Vector2 to be inserted.</param>
    public virtual void Insert(int index, Vector2 value)
    {
      int count = this._data.Count;
      if (index < 0)
        throw new BaseArgumentOutOfRangeException("index", index, "GreaterOrEqualZero");
      if (index > count)
        throw new BaseArgumentOutOfRangeException("index", index, "GreaterThanArrayCount");
      if (this._data.IsUnique)
        CheckValue(value);
      // Growth happens before the shift so the shift always has a free slot at the end.
      if (count == this._data.Items.Length)
      {
        this._data.EnsureCapacity(count + 1);
      }
      if (index < count)
      {
        // Moves items at index and beyond one slot right to open a gap for the new value.
        Array.Copy(this._data.Items, index, this._data.Items, index + 1, count - index);
      }
      this._data.Items[index] = value;
      this._data.Count++;
    }

    void IList.Insert(int index, object value)
    {
      this.Insert(index, (Vector2) value);
    }

    /// <summary>
    ///  Returns a read-only wrapper for the given vector2 list.
    /// </summary>
    /// <param name="collection">The collection to wrap.</param>
    /// <returns>
    ///  A <see cref="Brivelin.CyMath.Collections.Vector2List"/> wrapper that is read-only.
    /// </returns>
    public static Vector2List ReadOnly(Vector2List collection)
    {
      if (collection == null)
        throw new BaseArgumentNullException("collection");
      // The wrapper holds the same Data object as the source list, not a copy, so the caller keeps
      // a live read-only view.
      return new ReadOnlyVector2List(collection._data);
    }

    /// <summary>
    ///  Removes the first occurrence of a specific element from the
    ///  <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    /// <param name="value">The <see cref="System.Object"/> to remove from the
    ///  <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// The value can be <see langword="null"/> for reference types.</param>
    public void Remove(Vector2 value)
    {
      int index = IndexOf(value);
      if (index >= 0)
      {
        this.RemoveAt(index);
      }
    }

    void IList.Remove(object value)
    {
      Remove((Vector2) value);
    }

    /// <summary>
    ///  Removes the element at the specified index of the
    ///  <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    /// <param name="index">The zero-based index of the element to remove.</param>
    public virtual void RemoveAt(int index)
    {
      if (index < 0)
        throw new BaseArgumentOutOfRangeException("index", index, "GreaterOrEqualZero");
      if (index >= this._data.Count)
        throw new BaseArgumentOutOfRangeException("index", index, "GreaterThanArrayCount");
      Data data = this._data;
      // Count is decremented first so the shift below moves exactly the items after index.
      int count = --data.Count;
      Vector2[] items = this._data.Items;
      if (index < count)
      {
        Array.Copy(items, index + 1, items, index, count - index);
      }
      // The freed last slot is cleared so the list holds no reference to the removed point.
      items[count] = null;
    }

    /// <summary> Removes a range of elements from
    ///  the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    /// <param name="index">The zero-based starting index of the range of elements to remove.</param>
    /// <param name="count">The number of elements to remove.</param>
    public virtual void RemoveRange(int index, int count)
    {
      if (index < 0)
        throw new BaseArgumentOutOfRangeException("index", index, "GreaterOrEqualZero");
      if (count < 0)
        throw new BaseArgumentOutOfRangeException("count", count, "GreaterOrEqualZero");
      if (index + count > this._data.Count)
        throw new BaseArgumentException("InvalidOffsLen");
      if (count == 0)
        return;
      // Count is reduced first; the tail after the removed range is then shifted down over it.
      this._data.Count -= count;
      if (index < this._data.Count)
      {
        Array.Copy(this._data.Items, index + count, this._data.Items, index, this._data.Count - index);
      }
      // Clears the count slots left behind at the end after the shift.
      Array.Clear(this._data.Items, this._data.Count, count);
    }

    /// <summary>
    ///  Reverses the order of the elements in the entire <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    public virtual void Reverse()
    {
      if (this._data.Count > 1)
      {
        Array.Reverse(this._data.Items, 0, this._data.Count);
      }
    }

    /// <summary>
    ///  Reverses the order of the elements in the specified range.
    /// </summary>
    /// <param name="index">The zero-based starting index of the range to reverse.</param>
    /// <param name="count">The number of elements in the range to reverse.</param>
    public virtual void Reverse(int index, int count)
    {
      if (index < 0)
        throw new BaseArgumentOutOfRangeException("index", index, "GreaterOrEqualZero");
      if (count < 0)
        throw new BaseArgumentOutOfRangeException("count", count, "GreaterOrEqualZero");
      if (index + count > this._data.Count)
        throw new BaseArgumentException("InvalidOffsLen");
      // Ranges of zero or one item are left untouched since reversing or sorting them changes
      // nothing.
      if (count > 1 && this._data.Count > 1)
      {
        Array.Reverse(this._data.Items, index, count);
      }
    }

    /// <summary>
    ///  Sorts the elements in the entire <see cref="Brivelin.CyMath.Collections.Vector2List"/>.
    /// </summary>
    public virtual void Sort()
    {
      if (this._data.Count > 1)
      {
        Array.Sort(this._data.Items, 0, this._data.Count);
      }
    }

    /// <summary>
    ///  Sorts the elements in the entire <see cref="Brivelin.CyMath.Collections.Vector2List"/> using
    ///  the specified comparer.
    /// </summary>
    /// <param name="comparer">The <see cref="System.Collections.IComparer"/> implementation to use when comparing elements.</param>
    /// <exception cref="Brivelin.CyUtil.BaseInvalidOperationException">
    ///  <paramref name="comparer"/> is <see langword="null"/>, and
    ///  the <see cref="Brivelin.CyMath.Collections.Vector2List"/> elements are not of the same type in
    ///  the array.
    /// </exception>
    /// <exception cref="Brivelin.CyUtil.BaseArgumentException">
    ///  The implementation of <paramref name="comparer"/> caused an error during the
    ///  sort.  For example, <paramref name="comparer"/> might not return 0 when comparing
    ///  an element with itself.
    /// </exception>
    /// <exception cref="Brivelin.CyUtil.BaseInvalidOperationException">
    ///  <paramref name="comparer"/> is <see langword="null"/>, and
    ///  one or more elements in the <see cref="Brivelin.CyMath.Collections.Vector2List"/> do not implement
    ///  the <see cref="System.IComparable"/> interface.
    /// </exception>
    public virtual void Sort(IComparer comparer)
    {
      if (this._data.Count > 1)
      {
        Array.Sort(this._data.Items, 0, this._data.Count, comparer);
      }
    }

    /// <summary>
    ///  Sorts the elements in a range of elements in the <see cref="Brivelin.CyMath.Collections.Vector2List"/> using the
    ///  specified comparer.
    /// </summary>
    /// <param name="index">The zero-based starting index of the range to sort.</param>
    /// <param name="count">The length of the range to sort.</param>
    /// <param name="comparer">The <see cref="System.Collections.IComparer"/> implementation to use when comparing
    /// elements, or <see langword="null"/> to use the <see cref="System.IComparable"/>
    /// implementation of each element..</param>
    /// <exception cref="Brivelin.CyUtil.BaseInvalidOperationException">
    ///  <paramref name="comparer"/> is <see langword="null"/>, and
    ///  the <see cref="Brivelin.CyMath.Collections.Vector2List"/> elements are not of the same type in
    ///  the array.
    /// </exception>
    /// <exception cref="Brivelin.CyUtil.BaseArgumentException">
    ///  The implementation of <paramref name="comparer"/> caused an error during the
    ///  sort.  For example, <paramref name="comparer"/> might not return 0 when comparing
    ///  an element with itself.
    /// </exception>
    /// <exception cref="Brivelin.CyUtil.BaseInvalidOperationException">
    ///  <paramref name="comparer"/> is <see langword="null"/>, and
    ///  one or more elements in the <see cref="Brivelin.CyMath.Collections.Vector2List"/> do not implement
    ///  the <see cref="System.IComparable"/> interface.
    /// </exception>
    public virtual void Sort(int index, int count, IComparer comparer)
    {
      if (index < 0)
        throw new BaseArgumentOutOfRangeException("index", index, "GreaterOrEqualZero");
      if (count < 0)
        throw new BaseArgumentOutOfRangeException("count", count, "GreaterOrEqualZero");
      if (index + count > this._data.Count)
        throw new BaseArgumentException("InvalidOffsLen");
      if (count > 1 && this._data.Count > 1)
      {
        Array.Sort(this._data.Items, index, count, comparer);
      }
    }

    /// <summary>
    ///  Copies the elements of the <see cref="Brivelin.CyMath.Collections.Vector2List"/> to a new array.
    /// </summary>
    /// <returns>An <see cref="Brivelin.CyMath.Collections.Vector2"/> containing copies of the elements of
    ///  the <see cref="Brivelin.CyMath.Collections.Vector2List"/>.</returns>
    public Vector2[] ToArray()
    {
      Vector2[] array = new Vector2[this._data.Count];
      Array.Copy(this._data.Items, array, this._data.Count);
      return array;
    }

    public PointF[] ToPointFs()
    {
      // Coordinates are narrowed from double to float, so precision beyond float is lost.
      PointF[] pf = new PointF[Count];
      for (int i = 0; i < Count; i++)
        pf[i] = new PointF((float) this._data.Items[i].x, (float) this._data.Items[i].y);
      return pf;
    }

    /// <summary>
    ///  Sets the capacity to the actual number of elements.
    /// </summary>
    public virtual void TrimToSize()
    {
      this._data.Alloc(this._data.Count);
    }

    /// <summary>
    ///   Remove duplicates from this vector2 list
    /// </summary>
    /// <param name="isPolygon">indicate wether or not this vl holds polygon points</param>
    public void RemoveDuplicates(bool isPolygon)
    {
      this.RemoveDuplicates(1e-05, isPolygon);
    }

    /// <summary>
    ///   Remove duplicates from this vector2 list
    /// </summary>
    /// <param name="tolerance">tolerance used for comparison</param>
    /// <param name="isPolygon">indicate wether or not this vl holds polygon points</param>
    public void RemoveDuplicates(double tolerance, bool isPolygon)
    {
      if (!isPolygon)
      {
        // We just remove single points
        Vector2List removalList = new Vector2List();
        int cnt = this.Count;
        for (int i = 0; i < cnt; i++)
        {
          // don't remove a point twice
          bool toRemove = false;
          IVector2Enumerator refLI = removalList.GetEnumerator();
          try
          {
            while (refLI.MoveNext())
            {
              // don't remove a point twice
              if ((object)refLI.Current == (object)this[i])
              {
                toRemove = true;
                break;
              }
            }
          }
          finally
          {
            IDisposable refIDisp = refLI as IDisposable;
            if (refIDisp != null)
              refIDisp.Dispose();
          }

          if (!toRemove)
          {
            for (int j = 0; j < cnt; j++)
            {
              // don't compare a point against itself
              if (j == i)
                continue;

              if (this[i].NearEqual(this[j], tolerance))
              {
                // Both the earlier and later near-equal partners are collected, and Remove then
                // deletes by the value equality operator, not by this reference.
                removalList.Add(this[j]);
              }
            }
          }
        }

        // do removal
        /* The catch is, that you cannot modify an enumaration. Therefore we use the
         * removal list which is another vector2 list and here we can iterate over */
        IVector2Enumerator li = removalList.GetEnumerator();
        try
        {
          // Removal is done after the scan because the enumerator throws once the count changes.
          while (li.MoveNext())
            Remove(li.Current as Vector2);
        }
        finally
        {
          IDisposable idisp = li as IDisposable;
          if (idisp != null)
            idisp.Dispose();
        }
      } // end if
      else
      {
        if (this.Count < 2)
          return;

        // For polygons, each point is compared only with the last kept point, walking in order
        // around the ring.
        List<Vector2> rl = new List<Vector2>();
        Vector2 first = this[0];

        // a point within tolerance of the last kept point is removed;
        // the loop wraps past the start to include the closing points
        for (int cnt = 0; cnt < Count; cnt++)
        {
          // The modulo wraps the index; for example with Count 4 the indices visited are 1, 2, 3,
          // 0.
          int curIndex = (cnt + 1) % Count;
          if (Vector2.TestDistanceLower(first, this[curIndex], tolerance))
          {
            rl.Add(this[curIndex]);
          }
          else
          {
            first = this[curIndex];
          }
        }

        // Remove deletes the first equal point, which may be an earlier occurrence than the one
        // collected.
        foreach (Vector2 p in rl)
          this.Remove(p);
      } // end else
    }

    /// <summary>
    ///   Remove all colinear points from this list
    /// </summary>
    /// <param name="closed">indicate wether or not this is a closed line or not</param>
    public void RemoveColinearPoints(bool closed, double tolerance)
    {
      Vector2List removalList = new Vector2List();
      if (closed && this.Count > 0)
      {
        // The loop runs Count plus one steps, so index 0 is visited twice and the point where the
        // ring closes is tested against both neighbours.
        for (int c = 0; c < this.Count + 1; c++)
        {
          int i = c % this.Count;
          // Neighbours wrap around, so the first point's previous is the last point and the last
          // point's next is the first.
          int iprev = ((i - 1) < 0) ? this.Count - 1 : i - 1;
          int inext = ((i + 1) >= this.Count) ? 0 : i + 1;

          // Both edges are unit direction vectors, so parallel edges compare near-equal no matter
          // how long they are.
          Vector2 p_prev_p = this[i].SubtractNormalized(this[iprev]);
          Vector2 p_next_p = this[inext].SubtractNormalized(this[i]);

          // a) Consecutive edges are parallel
          if (p_prev_p.NearEqual(p_next_p, tolerance))
            removalList.Add(this[i]);
          else
            // b) Consecutive edges are antiparallel flaps
            if (p_prev_p.NearEqual(p_next_p.Inverted()))
            {
              // check if it is on the single line or within flap
              if (this[inext].OnLineSegment(this[iprev], this[i]))
                removalList.Add(this[i]);
            }
        }
      }
      else
      {
        // An open line is scanned in sliding triples; for fewer than three points imax is 0 or
        // less and nothing is removed.
        int imax = this.Count - 2;
        for (int i = 0; i < imax; i++)
        {
          int ip = ((i + 1) >= this.Count) ? 0 : i + 1;
          int ipp = ((i + 2) >= this.Count) ? 0 : i + 2;

          // Both directions start at the first point of the triple, so the middle point is removed
          // when the third lies the same way from the first.
          Vector2 p_prev_p = this[ip].SubtractNormalized(this[i]);
          Vector2 p_next_p = this[ipp].SubtractNormalized(this[i]);

          // a) Consecutive edges are parallel
          if (p_prev_p.NearEqual(p_next_p, tolerance))
            removalList.Add(this[ip]);
          else
            // b) Consecutive edges are antiparallel flaps
            if (p_prev_p.NearEqual(p_next_p.Inverted()))
            {
              // check if it is on the single line or within flap
              if (this[ipp].OnLineSegment(this[ip], this[i]))
                removalList.Add(this[ipp]);
            }
        }
      }

      // Points are removed by value after the scan, so the indices used during the scan stay
      // valid.
      for (int i = 0; i < removalList.Count; i++)
        Remove(removalList[i]);
    }

    /// <summary>
    ///   Removes colinear points.
    /// </summary>
    /// <param name="closed">indicate wether or not this is a closed line</param>
    public void RemoveColinearPoints(bool closed)
    {
      this.RemoveColinearPoints(closed, 1e-05);
    }

    /// <summary>
    ///   Returns the bounding box of all points
    /// </summary>
    public BBox2 GetBBox()
    {
      // Starts the box inverted so the first point sets both corners; with no non-null points the
      // box stays inverted, min at MaxValue and max at MinValue.
      Vector2 min_P = new Vector2(Double.MaxValue, Double.MaxValue);
      Vector2 max_P = new Vector2(Double.MinValue, Double.MinValue);
      foreach (Vector2 p in this)
      {
        if (p == null)
          continue;
        min_P.x = Util.Min(min_P.x, p.x); min_P.y = Util.Min(min_P.y, p.y);
        max_P.x = Util.Max(max_P.x, p.x); max_P.y = Util.Max(max_P.y, p.y);
      }
      return new BBox2(min_P, max_P);
    }

    /// <summary>
    /// Gets nearest point to input point. Could be null if no points present.
    /// </summary>
    public Vector2 GetNearestPoint(Vector2 point)
    {
      // Returns null for an empty list; on equal distances the earlier point is kept because the
      // test is strictly less.
      Vector2 nearest = null;
      double dist = Double.MaxValue;
      foreach (Vector2 p in this)
      {
        double curDist = p.GetDistanceTo(point);
        if (curDist < dist)
        {
          dist = curDist;
          nearest = p;
        }
      }
      return nearest;
    }

    #region Tag Functions

    /// <summary>
    ///   Backup the tags
    /// </summary>
    /// <returns>an object array of the tags</returns>
    public object[] BackupTags()
    {
      int cnt = this._data.Count;
      // An empty list returns null rather than an empty array.
      if ( cnt < 1 )
        return null;
      object[] backup = new object[cnt];
      for ( int i = 0; i < cnt; i++ )
      {
        if (this._data.Items[i] != null && this._data.Items[i].Tag != null)
          backup[i] = this._data.Items[i].Tag;
        else
          backup[i] = null;
      }
      return backup;
    }

    /// <summary>
    ///   Restores the tags from an object array
    /// </summary>
    public void RestoreTags( object[] backup )
    {
      int cnt = this._data.Count;
      // Tags are restored only when the backup length matches Count exactly; otherwise the call
      // does nothing.
      if (cnt < 1 || backup == null || backup.Length != cnt)
        return;

      for (int i = 0; i < cnt; i++)
      {
        if (this._data.Items[i] != null)
          this._data.Items[i].Tag = backup[i];
      }
    }

    #endregion

    public void RemoveNearEqual(Vector2 value)
    {
      if (value == null)
        return;
      int count = this._data.Count; // get a local copy
      Vector2[] items = this._data.Items;
      int index = -1;
      // Only the first near-equal point is removed, using the default tolerance of NearEqual.
      for (int i = 0; i < count; i++)
      {
        if (value.NearEqual(items[i]))
        {
          index = i;
          break;
        }
      }
      if (index >= 0)
        RemoveAt(index);
    }

    /// <summary>
    /// Determines whether both lists hold pointwise near-equal points.
    /// <returns>
    ///  true, if both lists have the same count and all points are near-equal;
    ///  otherwise false
    /// </returns>
    /// </summary>
    /// <remarks>NOTE!!! does not check the tags!</remarks>
    public bool NearEqual( Vector2List vl, double tolerance)
    {
      int thisCnt = this.Count;
      int vlCnt = vl.Count;
      // Lists of different lengths are never near-equal; points are compared pairwise in order, so
      // the same points in another order do not match.
      if ( thisCnt != vlCnt )
        return false;
      for (int i = 0; i < thisCnt; i++)
      {
        if ( !this[i].NearEqual(vl[i], tolerance) )
          return false;
      }
      return true;
    }

    public bool NearEqual( Vector2List vl )
    {
      return this.NearEqual(vl, 1e-05);
    }

    /// <summary>
    ///   Quicksort implementation
    /// </summary>
    public void Quicksort()
    {
      if (this.IsReadOnly)
        throw new BaseNotSupportedException("ReadOnly");
      // An empty list passes right as -1, so the left-less-than-right test returns at once.
      Quicksort(this._data.Items, 0, this.Count - 1);
    }

    /// <summary>
    ///   Method that adds a Vector2 list but instead of simply appending the new list it makes an entry
    ///   at a start Vector2
    /// </summary>
    public virtual void AddRange( Vector2List collection, int startAt )
    {
      // A start index outside the source appends it in its usual order.
      if (startAt < 0 || startAt >= collection.Count)
        AddRange(collection);
      else
      {
        // Appends all items starting at startAt and wrapping; for example count 4 and startAt 2
        // appends items 2, 3, 0, 1.
        for (int i = 0; i < collection.Count; i++)
        {
          Add(collection[startAt]);

          startAt++;
          if (startAt >= collection.Count)
            startAt = 0;
        }
      }
    }

    /// <summary>
    ///   Return index based on comparision
    /// </summary>
    /// <param name="value">value to compare against</param>
    public int IndexOf( Vector2 value, bool compareNearEqual )
    {
      if (!compareNearEqual)
        return IndexOf(value);
      // A null value never matches in near-equal mode.
      if (value == null)
        return -1;
      for (int i = 0; i < this._data.Count; i++)
      {
        if (value.NearEqual(this._data.Items[i]))
          return i;
      }
      return -1;
    }

    /// <summary>
    ///  Adds the elements of a Vector2 array to the current Vector2 list.
    /// </summary>
    /// <param name="array">the Vector2 array whose elements should be added to the current Vector2 list</param>
    /// <param name="count">the number of elements from array to be added</param>
    private void AddRange( Vector2[] array, int count  )
    {
      if (count == 0)
        return;
      if (this._data.IsUnique)
      {
        for (int i = 0; i < count; i++)
        {
          CheckValue(array[i]);
          for (int j = 0; j < i; j++)
          {
            if (array[j] == array[i])
              throw new BaseNotSupportedException("UniqueExceptions");
          }
        }
      }
      // Grows at most once for the whole range, so a large AddRange does not reallocate
      // repeatedly.
      if (this._data.Count + count > this._data.Items.Length)
      {
        this._data.EnsureCapacity(this._data.Count + count);
      }
      // The source is always read from offset 0; callers pass the list's internal array with its
      // Count so unused slots are not copied.
      Array.Copy(array, 0, this._data.Items, this._data.Count, count);
      this._data.Count += count;
    }

    /// <summary>
    ///  Checks whether the collection contains any duplicates.
    /// </summary>
    private void CheckDuplicates()
    {
      Vector2[] items = this._data.Items;
      // Walks from the end; an element whose first occurrence lies before its own index is a
      // duplicate, so a list of n items takes up to n*n comparisons.
      for (int i = this._data.Count - 1; i > 0; i--)
      {
        if (this.IndexOf(items[i]) < i)
        {
          throw new InvalidOperationException("UniqueWithDuplicates");
        }
      }
    }

    /// <summary>
    ///  Checks if the Vector2 to be inserted is already contained in the collection.
    /// </summary>
    /// <param name="value">the Vector2 to be inserted into the collection.</param>
    private void CheckValue(Vector2 value)
    {
      if (IndexOf(value) >= 0)
      {
        throw new BaseNotSupportedException("UniqueExceptions");
      }
    }

    /// <summary>
    ///  Checks if the Vector2 to be inserted is already contained in the collection.
    /// </summary>
    /// <param name="value">the Vector2 to be inserted into the collection.</param>
    /// <param name="index">the index in the collection, where the new element should get.</param>
    private void CheckValue(Vector2 value, int index)
    {
      // Allows writing a value at the index it already occupies, so re-setting an element in
      // unique mode does not throw.
      int indexOfValue = this.IndexOf(value);
      if (indexOfValue >= 0 && indexOfValue != index)
      {
        throw new BaseNotSupportedException("UniqueExceptions");
      }
    }

    /// <summary>
    ///  Internal Quicksort method
    /// </summary>
    /// <param name="array">the array to sort</param>
    /// <param name="left">the left boundary</param>
    /// <param name="right">the right boundary</param>
    private static void Quicksort( Vector2 [] array, int left, int right)
    {
      if (left < right)
      {
        int i = left, j = right;
        // Pivot is the middle element, so already sorted input does not cause the worst case.
        Vector2 pivot = array [(left + right)/2];

        do
        {
          while (array[i].CompareTo(pivot) == -1) i++;
          while (pivot.CompareTo(array[j]) == -1) j--;

          // Crossing indices stop the partition; equal elements are swapped as well, which keeps
          // both halves from being empty.
          if (i <= j)
          {
            Swap (array, i, j);

            i++;
            j--;
          }
        } while (i <= j);

        // After partitioning, everything up to j is no greater than the pivot and everything from
        // i onward is no less.
        Quicksort (array, left, j);
        Quicksort (array, i, right);
      }
    }

    /// <summary>
    ///   Swaps two elements in an vector2 array
    /// </summary>
    /// <param name="array">the array in question</param>
    /// <param name="i">index one</param>
    /// <param name="j">index two</param>
    private static void Swap( Vector2 [] array, int i, int j)
    {
      Vector2 temp = array [i];
      array [i] = array [j];
      array [j] = temp;
    }

    #endregion ICollectionMethods

    /// <summary>
    ///  A class which represents a Vector2 collection.  The class
    ///  is a ref-type that stores the actual data and some extra information.  For perf
    ///  reasons all the members in Data are not private - helpers will access the members
    ///  without going through property accessors.
    /// </summary>
    [Serializable()]
    [NotObfuscateAttribute()]
    private sealed class Data
    {
      [NotObfuscateAttribute()]
      public const int DefaultCapacity = 16;
      [NotObfuscateAttribute()]
      public Vector2[] Items;
      [NotObfuscateAttribute()]
      public int Count;
      [NotObfuscateAttribute()]
      public bool IsUnique;

      public Data()
      {
      }

      /// <summary>
      /// Checks the target array.
      /// </summary>
      /// <param name="array">The array to be checked.</param>
      /// <param name="index">The index at which copying begins.</param>
      public void CheckTargetArray(Array array, int index)
      {
        if (array == null)
          throw new BaseArgumentNullException("array");
        if (array.Rank > 1)
          throw new BaseArgumentException("MultiDim", "array");
        // An empty list may be copied to index 0 of any array, including an empty one, which the
        // index checks below would otherwise reject.
        if (index == 0 && this.Count == 0)
          return;

        if (index < 0)
          throw new BaseArgumentOutOfRangeException("index", index, "GreaterOrEqualZero");
        if (index >= array.Length)
          throw new BaseArgumentException("IndexOutOfRange", "index");
        // The target must have room for all Count items after index; for example Count 5 into a
        // 10-element array needs index 5 or lower.
        if (this.Count > array.Length - index)
          throw new BaseArgumentException("NotEnoughSpace", "array");
      }

      public void EnsureCapacity(int min)
      {
        // Capacity doubles on growth, or starts at DefaultCapacity when the array is empty; for
        // example 16 grows to 32, then 64, unless min is larger.
        int newCapacity = this.Items.Length == 0 ? DefaultCapacity : this.Items.Length * 2;
        if (newCapacity < min)
          newCapacity = min;
        Alloc(newCapacity);
      }

      public void Alloc(int newCapacity)
      {
        if (newCapacity != this.Items.Length)
        {
          // A requested capacity of zero allocates DefaultCapacity instead, so TrimToSize on an
          // empty list leaves 16 slots rather than an empty array.
          if (newCapacity == 0)
          {
            this.Items = new Vector2[DefaultCapacity];
            return;
          }
          // Only the first Count items are copied, so slots beyond Count are never carried over.
          Vector2[] newItems = new Vector2[newCapacity];
          Array.Copy(this.Items, newItems, this.Count);
          this.Items = newItems;
        }
      }
    }

    /// <summary>
    ///  A class which represents a read-only wrapper of a Vector2List.
    /// </summary>
    private sealed class ReadOnlyVector2List : Vector2List
    {
      /// <summary>
      /// Shares the wrapped list's Data instance, so changes made through the original list show up
      /// here; only this wrapper refuses writes.
      /// </summary>
      public ReadOnlyVector2List(Data data)
        : base(data)
      {
      }

      public override int Capacity
      {
        get
        {
          return base.Capacity;
        }
        set
        {
          throw new BaseNotSupportedException("ReadOnly");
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
          throw new BaseNotSupportedException("ReadOnly");
        }
      }

      public override Vector2 this [int index]
      {
        get
        {
          return base[index];
        }
        set
        {
          throw new BaseNotSupportedException("ReadOnly");
        }
      }

      public override int Add(Vector2 value)
      {
        throw new BaseNotSupportedException("ReadOnly");
      }

      public override void AddRange(Vector2List collection)
      {
        throw new BaseNotSupportedException("ReadOnly");
      }

      public override void AddRange(Vector2[] array)
      {
        throw new BaseNotSupportedException("ReadOnly");
      }

      public override void Clear()
      {
        throw new BaseNotSupportedException("ReadOnly");
      }

      public override Object Clone()
      {
        return new ReadOnlyVector2List(((Vector2List) base.Clone())._data);
      }

      public override void Insert(int index, Vector2 value)
      {
        throw new BaseNotSupportedException("ReadOnly");
      }

      public override void RemoveAt(int index)
      {
        throw new BaseNotSupportedException("ReadOnly");
      }

      public override void RemoveRange(int index, int count)
      {
        throw new BaseNotSupportedException("ReadOnly");
      }

      public override void Reverse()
      {
        throw new BaseNotSupportedException("ReadOnly");
      }

      public override void Reverse(int index, int count)
      {
        throw new BaseNotSupportedException("ReadOnly");
      }

      public override void Sort()
      {
        throw new BaseNotSupportedException("ReadOnly");
      }

      public override void Sort(IComparer comparer)
      {
        throw new BaseNotSupportedException("ReadOnly");
      }

      public override void Sort(int index, int count, IComparer comparer)
      {
        throw new BaseNotSupportedException("ReadOnly");
      }

      public override void TrimToSize()
      {
        throw new BaseNotSupportedException("ReadOnly");
      }
    }

    /// <summary>
    ///  Represents an enumerator of an <see cref="Brivelin.CyMath.Collections.Vector2List"/>
    /// </summary>
    [Serializable()]
    private sealed class Enumerator : IVector2Enumerator
    {
      private readonly Data _data;
      private int _count;
      private int _index;

      /// <summary>
      /// The count is captured at creation; any Add or Remove afterwards makes the next MoveNext
      /// throw.
      /// </summary>
      internal Enumerator(Data data)
      {
        this._data = data;
        this._count = data.Count;
        this._index = -1;
      }

      public Vector2 Current
      {
        get
        {
          // Current throws before the first MoveNext and after the last one.
          if (this._index < 0 || this._index >= this._data.Count)
            throw new InvalidOperationException("EnumOpCantHappen");
          return this._data.Items[this._index];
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
        // The enumerator detects modification only by comparing counts, so a set through the
        // indexer or a sort that keeps the count the same is not detected.
        if (this._count != this._data.Count)
          throw new InvalidOperationException("EnumFailedVersion");
        return (++this._index < this._count);
      }

      /// <summary>
      /// Reset re-reads the count, so an enumerator can be reused after the list changes size.
      /// </summary>
      public void Reset()
      {
        this._count = this._data.Count;
        this._index = -1;
      }
    }
  }

  /// <summary>
  /// This class is a comparer class that can sort given point in relations to the distance
  /// of a reference point from the smallest to the highest.
  /// 
  /// Inputs objects can be only of the type <see cref="Vector2"/>
  /// 
  /// Usage is like this: <para />
  /// 1. create a new VectorDistanceComparer with a reference point
  /// 2. now you can use this comparer object in Array.Sort or Vector2List.Sort.
  /// </summary>
  public class VectorDistanceComparer : IComparer
  {
    private Vector2 _refPoint;

    /// <summary>
    /// Implements this class
    /// </summary>
    /// <param name="refPoint">the reference point</param>
    public VectorDistanceComparer(Vector2 refPoint)
    {
      this._refPoint = refPoint;
    }

    #region IComparer Members

    /// <summary>
    /// the comparison method implementation
    /// </summary>
    /// <param name="obj1">Input 1</param>
    /// <param name="obj2">Input 2</param>
    /// <returns>-1;0;+1</returns>
    public int Compare(object obj1, object obj2)
    {
      // Both inputs must be Vector2; null fails the is test and throws as well.
      if (!(obj1 is Vector2))
      {
        Logging.Log(this, "Vector2List.VectorDistanceComparer.Compare", "Input is not of the type Vector2", LoggingType.Debug);
        throw new BaseArgumentException("Input is not of the type Vector2");
      }
      if (!(obj2 is Vector2))
      {
        Logging.Log(this, "Vector2List.VectorDistanceComparer.Compare", "Input is not of the type Vector2", LoggingType.Debug);
        throw new BaseArgumentException("Input is not of the type Vector2");
      }

      Vector2 temp1 = obj1 as Vector2;
      double dist1 = this._refPoint.GetDistanceTo(temp1);

      Vector2 temp2 = obj2 as Vector2;
      double dist2 = this._refPoint.GetDistanceTo(temp2);

      // Distances within the NearEqual tolerance count as equal, so near ties keep no defined
      // order after a sort.
      if (Util.NearEqual(dist1, dist2))
        return 0;

      if (dist1 < dist2)
        return -1;
      if (dist1 > dist2)
        return 1;
      return 0;
    }

    #endregion
  }
}
