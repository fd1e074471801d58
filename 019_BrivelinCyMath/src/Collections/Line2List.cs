using System;
using System.Collections;
using Brivelin.CyMath.Geo2D;
using Brivelin.PrilaZo;
using NineRays.Obfuscator;

namespace Brivelin.CyMath.Collections
{

///<summary>A simple line2 collection.
///<p>This code is a port from System.Collections.ArrayList implemented with arrays.
///Its methods are the same as the ArrayList type and more.
///This code IS NOT thread safe.</p>
///<pre>Applications should use these wrappers instead:
///Use Line2List.ReadOnly for a read only list.
///The wrappers below are NOT complete implementations.
///Only a few ILine2List and IList methods are overriden.</pre>
///<p>NOTE: This collection does not implement all methods and properties.</p>
///</summary>
[Serializable]
public class Line2List : ILine2List, ICloneable
{
  /// <summary>The Line2 Collection.
  ///<p>This member is used by this class and inherited ones.</p></summary>
  [NotObfuscate]
  readonly Data _data;

  /// <summary>
  /// Used only by ReadOnlyList so that the wrapper and the wrapped list share one Data object.
  /// </summary>
  private Line2List(Data data)
  {
    _data = data;
  }

  /// <summary>Default constructor. The initial capacity is 16.</summary>
  public Line2List()
  {
    _data = new Data();
    _data.Items = new Line2[Data.Capacity];
  }

  /// <summary>Constructor for a given initial capacity. The current count is zero.</summary>
  public Line2List(int capacity)
  {
    if (capacity < 0)
      throw new BaseArgumentOutOfRangeException(R.Capacity, capacity,
                                                ExceptionMsg.MustBeGreaterOrEqualThanZero);
    _data = new Data();
    _data.Items = new Line2[capacity];
  }

  /// <summary>Constructor and add collection. This collection's current capacity is equal to the collection's current count.</summary>
  public Line2List(Line2List collection)
  {
    if (collection == null)
      throw new BaseArgumentNullException(R.List);
    _data = new Data();
    _data.Items = new Line2[collection.Count];
    InternalAddRange(collection._data.Items, collection.Count);
  }

  /// <summary>Constructor and add array. This collection's current capacity is equal to the array's current count.</summary>
  public Line2List(Line2[] array)
  {
    if (array == null)
      throw new BaseArgumentNullException(R.Array);
    _data = new Data();
    _data.Items = new Line2[array.Length];
    InternalAddRange(array, array.Length);
  }

///<summary>Gets or sets the capacity.
///<p>There are 2 ways of modifying this collection. Option 1: modify the current capacity,
///and option 2: set the desired capacity with TrimToSize() after all additions.</p>
///<p>Capacity is the current size of a collection's internal data structure.
///Capacity is usually larger than Count, automatically re-sizing as necessary.
///Reducing capacity always causes data reallocation and may create free memory.
///Increasing capacity does not change Count, which is the actual number of inserted/added items.</p></summary> 
  public virtual int Capacity
  {
    // This is the array length and can exceed Count; slots past Count are null.
    get { return _data.Items.Length; }
    set
    {
      // Shrinking below Count would lose items, so it is refused.
      if (value < _data.Count)
        throw new BaseArgumentOutOfRangeException(R.Value, value, ExceptionMsg.MustBeGreaterOrEqualToCount);
      _data.SetCapacity(value);
    }
  }

///<summary>Gets the number of elements actually contained in this list.</summary>
	public int Count
	{
		get { return _data.Count; }
	}

///<summary>Tells if this list is fixed size.</summary>
  public virtual bool IsFixedSize
  {
    get { return false; }
  }

///<summary>Tells if this list is read only.</summary>
  public virtual bool IsReadOnly
  {
    get { return false; }
  }

///<summary>Returns false.</summary>
  public bool IsSynchronized
  {
    get { return false; }
  }

///<summary>Tells if all items are unique.
///<p>Line2 is already a reference type, it can be added multiple times to the collection.
///If this property is true, then no duplicates are allowed.
///If this property is false, duplicates are allowed.
///Clone() transfers this property.
///Turning this property to true causes an InvalidOperationException if the list is not initially unique.</p></summary>
  public virtual bool IsUnique
  {
    get { return _data.IsUnique; }
    set
    {
      // Setting the same value does nothing, which skips the full duplicate scan.
      if (value == _data.IsUnique)
        return;
      // Checks the existing items before the flag changes, so a failed check leaves IsUnique
      // false.
      if (value) InternalValidate();
      _data.IsUnique = value;
    }
  }

/// <summary>An indexer for the ILine2List interface.</summary>
/// <exception cref="BaseArgumentOutOfRangeException"/>
	public virtual Line2 this[int index]
	{
		get
		{
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(R.index, index, ExceptionMsg.MustBeGreaterOrEqualThanZero);
			if (index >= _data.Count)
				throw new BaseArgumentOutOfRangeException(R.index, index, ExceptionMsg.MustBeSmallerThanCount);
			return _data.Items[index];
		}
		set
		{
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(R.index, index, ExceptionMsg.MustBeGreaterOrEqualThanZero);
			if (index >= _data.Count)
				throw new BaseArgumentOutOfRangeException(R.index, index, ExceptionMsg.MustBeSmallerThanCount);
			// Runs before the store, so a rejected duplicate leaves the slot unchanged.
			if (_data.IsUnique) InternalValidate(value, index);
			_data.Items[index] = value;
		}
	}

	object IList.this[int index]
	{
		get { return this[index]; }
		set { this[index] = (Line2) value; }
	}


///<summary>SyncRoot property</summary>
	public object SyncRoot
	{
		// The shared Data object is the lock target, so a read-only wrapper and its source lock on
		// the same object.
		get { return _data; }
	}

/// <summary>Add a value.</summary>
/// <exception cref="BaseNotSupportedException"/>
/// <exception cref="NullReferenceException"/>
	public virtual int Add(Line2 value)
	{
		// Runs before growth and store, so a rejected duplicate leaves Count and capacity
		// unchanged.
		if (_data.IsUnique) InternalValidate(value);
		int count = _data.Count;
		if (count == _data.Items.Length)
      _data.EnsureCapacity(count + 1);
		_data.Items[count] = value;
		// Post-increment returns the index of the new item, which is the Count before the add.
		return _data.Count++;
	}

	int IList.Add(object value)
	{
    return Add((Line2) value);
	}

/// <summary>Add a collection.</summary>
/// <exception cref="BaseNotSupportedException"/>
/// <exception cref="BaseArgumentNullException"/>
/// <exception cref="NullReferenceException"/>
	public virtual void AddRange(Line2List collection)
	{
		if (collection == null)
			throw new BaseArgumentNullException(R.List);
		InternalAddRange(collection._data.Items, collection.Count);
	}

/// <summary>Add a collection.</summary>
/// <exception cref="BaseNotSupportedException"/>
/// <exception cref="BaseArgumentNullException"/>
/// <exception cref="NullReferenceException"/>
	public virtual void AddRange(Line2[] array)
	{
    if (array == null)
			throw new BaseArgumentNullException(R.Array);
    InternalAddRange(array, array.Length);
	}

/// <exception cref="InvalidOperationException"/>
	public int BinarySearch(Line2 value, IComparer comparer)
	{
		// The comparer needs the items in the order it expects; only the first Count slots are
		// searched, so the null slots past Count are never compared.
		return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
	}

/// <exception cref="InvalidOperationException"></exception>
/// <exception cref="BaseArgumentOutOfRangeException"/>
/// <exception cref="BaseArgumentException"/>
	public int BinarySearch(int index, int count, Line2 value, IComparer comparer)
	{
		if (index < 0)
			throw new BaseArgumentOutOfRangeException(R.index, index, ExceptionMsg.MustBeGreaterOrEqualThanZero);
		if (count < 0)
			throw new BaseArgumentOutOfRangeException(R.count, count, ExceptionMsg.MustBeGreaterOrEqualThanZero);
		if (index + count > _data.Count)
			throw new BaseArgumentException("index + count may not exceed Count.");
		return Array.BinarySearch(_data.Items, index, count, value, comparer);
	}

/// <summary>Clear the collection.</summary>
/// <exception cref="BaseNotSupportedException"/>
	public virtual void Clear()
	{
		if (_data.Count == 0)
			return;

		// Clears the slots as well as the Count so no stale references remain in the array.
		Array.Clear(_data.Items, 0, _data.Count);
		_data.Count = 0;
	}

/// <summary>Returns a shallow copy of this object.
/// <p>Transfers the IsUnique property.</p></summary>
	public virtual object Clone()
	{
		// Capacity equals Count, so the clone has no spare room; the first Add will reallocate.
		var lst = new Line2List(Count);
    Array.Copy(_data.Items, 0, lst._data.Items, 0, _data.Count);
		lst._data.Count = _data.Count;
		lst._data.IsUnique = _data.IsUnique;
		return lst;
	}

///<summary>Determine if value is a member of the  collection.</summary>
  public bool Contains(Line2 value)
  {
    return IndexOf(value) >= 0;
  }

	bool IList.Contains(object value)
	{
    return Contains((Line2) value);
	}

/// <summary>Create a copy of this object.
/// <p>This property will copy the actual objects, not only their references.
/// The Clone method does ONLY a shallow object copy. E.g. 2 cloned collections will have
/// different collection objects, but the Line2 objects are
/// COMMON for both collections.</p></summary>
	public Line2List Copy()
	{
		int cnt = Count;
		var lst = new Line2List(cnt);
		Line2[] src = _data.Items;
		Line2[] dest = lst._data.Items;
		for (int i=0; i < cnt; i++)
		{
			// Null entries stay null; other entries are replaced by their own Clone. IsUnique is
			// not carried over, so the copy allows duplicates.
			if ((object) src[i] != null)
				dest[i] = (Line2) src[i].Clone();
		}
		lst._data.Count = cnt;
		return lst;
	}

/// <summary>Copy the entire collection.</summary>
/// <exception cref="InvalidCastException">Cannot cast all the objects to Value type.</exception>
	public void CopyTo(Line2[] array)
	{
    ((ICollection)this).CopyTo(array, 0);
	}

/// <summary>Copy the entire collection.</summary>
/// <exception cref="InvalidCastException">Cannot cast all the objects to Value type.</exception>
/// <exception cref="BaseArgumentException">The collection data type does not match the array type.</exception>
/// <exception cref="BaseArgumentNullException"/>
/// <exception cref="BaseArgumentOutOfRangeException"/>
/// <exception cref="ArrayTypeMismatchException">Values of the collection cannot be cast to array </exception>
	public void CopyTo(Line2[] array, int arrayIndex)
	{
    ((ICollection)this).CopyTo(array, arrayIndex);
	}

	void ICollection.CopyTo(Array array, int index)
	{
		_data.ValidateCopyTo(array, index);
		Array.Copy(_data.Items, 0, array, index, _data.Count);
	}

///<summary>Returns a typed enumerator.</summary>
	public ILine2Enumerator GetEnumerator()
	{
		return new Enumerator(_data);
	}

///<summary>Returns an enumerator.</summary>
	IEnumerator IEnumerable.GetEnumerator()	{ return (IEnumerator) GetEnumerator(); }

/// <summary>Determine the index of a specific entry. -1 if not found.</summary>
	public int IndexOf(Line2 value)
	{
    int count = _data.Count;
		Line2[] items = _data.Items;
		// The object cast avoids calling an overloaded == operator with null.
		if ((object) value == null)
		{
			for (int i=0; i < count; i++)
			{
				if ((object) items[i] == null)
					return i;
			}
			return -1;
		}
		for (int i=0; i < count; i++)
		{
      // Uses the == operator of Line2, which may be overloaded; Contains, Remove and the IsUnique
      // checks all depend on this comparison.
      if (value == items[i])
				return i;
		}
		return -1;
	}

	int IList.IndexOf(object value)
	{
    return IndexOf((Line2) value);
	}

/// <summary>Insert a 'Line2' element into the collection at the specified index.</summary>
/// <exception cref="BaseArgumentOutOfRangeException"/>
/// <exception cref="InvalidCastException"/>
/// <exception cref="BaseNotSupportedException"/>
/// <exception cref="NullReferenceException"/>
	public virtual void Insert(int index, Line2 value)
	{
		int count = _data.Count;
		if (index < 0)
			throw new BaseArgumentOutOfRangeException(R.index, index, ExceptionMsg.MustBeGreaterOrEqualThanZero);
		if (index > count)
			throw new BaseArgumentOutOfRangeException(R.index, index, "Index must be smaller than or equal to Count.");

    // The duplicate check comes before the shift so a rejected value leaves the array untouched.
    if (_data.IsUnique) InternalValidate(value);
    if (count == _data.Items.Length)
      _data.EnsureCapacity(count + 1);
    if (index < count)
    {
      // Shifts the tail right by one; capacity has already been ensured, so the last slot is free.
      Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
    }
    _data.Items[index] = value;
    unchecked { _data.Count++; }
	}

	void IList.Insert(int index, object value)
	{
    Insert(index, (Line2) value);
	}


/// <summary>The TypeSafe read only wrapper. Wraps the provided collection in a ReadOnly wrapper
/// that shares the data of the provided collection.</summary>
	public static Line2List ReadOnly(Line2List collection)
	{
		if (collection == null)
			throw new BaseArgumentNullException(R.List);
		// The wrapper shares the same Data instance, so later changes made through the original
		// list show through the read-only view.
		return new ReadOnlyList(collection._data);
	}

/// <summary>Remove the specified element.</summary>
/// <exception cref="InvalidCastException">The array cannot cast the collection value to value type.</exception>
/// <exception cref="NullReferenceException"/>
	public void Remove(Line2 value)
	{
    int i = IndexOf(value);
    if (i >= 0)
			RemoveAt(i);
	}

	void IList.Remove(object value)
	{
    Remove((Line2) value);
	}

/// <summary>Remove the element at the specified index.</summary>
	public virtual void RemoveAt(int index)
	{
    if (index < 0)
			throw new BaseArgumentOutOfRangeException(R.index, index, ExceptionMsg.MustBeGreaterOrEqualThanZero);
    if (index >= _data.Count)
			throw new BaseArgumentOutOfRangeException(R.index, index, ExceptionMsg.MustBeSmallerThanCount);

		int cnt = --_data.Count;
    Line2[] items = _data.Items;
    if (index < cnt)
		{
      Array.Copy(items, index + 1, items, index, cnt - index);
		}
		// The last slot is nulled after the shift so the array holds no stale reference past
		// Count.
		items[cnt] = null;
	}

	///<summary>Removes a range of elements from the list.</summary>
	///<exception cref="BaseArgumentOutOfRangeException">
	///	<p>1: index &lt; 0</p>
	///	<p>2: count &lt; 0</p>
	///</exception>
	///<exception cref="BaseArgumentException">index + count &gt; Count</exception>
	///<exception cref="NullReferenceException"/>
	///<param name="index">The position of the first component to remove</param>
	///<param name="count">The number of components to remove.</param>
  public virtual void RemoveRange(int index, int count)
	{
		if (index < 0)
			throw new BaseArgumentOutOfRangeException(R.index, index, ExceptionMsg.MustBeGreaterOrEqualThanZero);
		if (count < 0)
			throw new BaseArgumentOutOfRangeException(R.count, count, ExceptionMsg.MustBeGreaterOrEqualThanZero);
		if (index + count > _data.Count)
			throw new BaseArgumentException("index + count may not exceed Count.");

    if (count == 0)
      return; // no need to remove nothing

		// Count is reduced first; the tail from index + count is moved down, then the freed slots
		// at the end are cleared.
		_data.Count -= count;
    if (index < _data.Count)
		{
      // For Count 10, index 2 and count 3, the new Count is 7 and items 5 to 9 move to 2 to 6,
      // leaving slots 7 to 9 to be cleared.
      Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);  
		}
    Array.Clear(_data.Items, _data.Count, count);
	}

///<summary>Reverse all items.</summary>
///<exception cref="InvalidOperationException"/>
	public virtual void Reverse()
	{
    if (_data.Count > 1)
			Array.Reverse(_data.Items, 0, _data.Count);
	}

///<summary>Reverse <paramref name="count"/> items, starting at <paramref name="index"/>.</summary>
///<exception cref="BaseArgumentOutOfRangeException"/>
///<exception cref="BaseArgumentException"/>
///<exception cref="InvalidOperationException"/>
	public virtual void Reverse(int index, int count)
	{
		if (index < 0)
			throw new BaseArgumentOutOfRangeException(R.index, index, ExceptionMsg.MustBeGreaterOrEqualThanZero);
		if (count < 0)
			throw new BaseArgumentOutOfRangeException(R.count, count, ExceptionMsg.MustBeGreaterOrEqualThanZero);
		if (index + count > _data.Count)
			throw new BaseArgumentException("index + count may not exceed Count.");

    // The check on the total Count is redundant with count > 1, since index + count is at most
    // Count.
    if (count > 1 && _data.Count > 1)
			Array.Reverse(_data.Items, index, count);
	}

///<summary>Sort the collection using the default comparer.</summary>
///<exception cref="InvalidOperationException"/>
  public virtual void Sort()
  {
    if (_data.Count > 1)
      Array.Sort(_data.Items, 0, _data.Count);
  }

///<summary>Sort the collection using the given IComparer interface.</summary>
///<param name="comparer">IComparer interface.</param>
///<exception cref="InvalidOperationException"/>
  public virtual void Sort(IComparer comparer)
  {
    if (_data.Count > 1)
      Array.Sort(_data.Items, 0, _data.Count, comparer);
  }

///<summary>Sort <paramref name="count"/> items, starting at <paramref name="index"/>, using the given IComparer interface.</summary>
///<exception cref="BaseArgumentOutOfRangeException"/>
///<exception cref="BaseArgumentException"/>
///<exception cref="InvalidOperationException"/>
	public virtual void Sort(int index, int count, IComparer comparer)
	{
		if (index < 0)
			throw new BaseArgumentOutOfRangeException(R.index, index, ExceptionMsg.MustBeGreaterOrEqualThanZero);
		if (count < 0)
			throw new BaseArgumentOutOfRangeException(R.count, count, ExceptionMsg.MustBeGreaterOrEqualThanZero);
		if (index + count > _data.Count)
			throw new BaseArgumentException("index + count may not exceed Count.");

    if (count > 1 && _data.Count > 1)
      Array.Sort(_data.Items, index, count, comparer);
	}

///<summary>Copy the entire collection to a new array. If the collection is empty, then it returns an empty array.</summary>
/// <exception cref="BaseArgumentException">The collection data type does not match the array type.</exception>
	public Line2[] ToArray()
	{
    var lst = new Line2[_data.Count];
		Array.Copy(_data.Items, lst, _data.Count);
    return lst;
	}

///<summary>Set Capacity to Count.</summary>
	public virtual void TrimToSize()
	{
		_data.SetCapacity(_data.Count);
	}

///<summary>Returns the 2D bounding box of the lines in the list.</summary>
	public BBox2 GetBBox()
	{
		// The starting values are the extremes of double, so an empty list yields a box with min
		// at double.MaxValue and max at double.MinValue, which is inverted.
		var min = new Vector2(double.MaxValue, double.MaxValue);
		var max = new Vector2(double.MinValue, double.MinValue);
		foreach (Line2 L in this)
		{
			Line2 line2 = L;
			min.x = Util.Min(min.x, line2.p1.x);
			min.y = Util.Min(min.y, line2.p1.y);
			max.x = Util.Max(max.x, line2.p1.x);
			max.y = Util.Max(max.y, line2.p1.y);
			min.x = Util.Min(min.x, line2.p2.x);
			min.y = Util.Min(min.y, line2.p2.y);
			max.x = Util.Max(max.x, line2.p2.x);
			max.y = Util.Max(max.y, line2.p2.y);
		}
		return new BBox2(min, max);
	}

///<summary>Returns the nearest line.</summary>
///<param name="point">A point.</param>
	public Line2 GetNearestLine(Vector2 point)
	{
		Line2 result = null;
		double num = double.MaxValue;
		double num2 = double.MaxValue;
		foreach (Line2 L in this)
		{
			Line2 line2 = L;
			// A point lying on the infinite line through the segment is measured to the nearer end
			// point instead of by perpendicular distance; the projection parameter p decides which
			// end, 0.5 or less picking p1.
			if (point.GetLocation(line2.p1, line2.p2) == Util.VectorSide.Collinear)
			{
				double p = 0.0;
				bool value = line2.OnLineSegment(point, 1E-05, out p);
				if (p <= 0.5)
				{
					num = line2.p1.GetDistanceTo(point);
				}
				else
					num = line2.p2.GetDistanceTo(point);
			}
			else
				num = line2.GetDistanceTo(point);
			// Strict less-than keeps the first of several equally near lines; an empty list
			// returns null.
			if (num < num2)
			{
				num2 = num;
				result = line2;
			}
		}
		return result;
	}

  ///<summary>Removes duplicate objects with the same yet not equal references.</summary>
  public void RemoveDuplicates()
  {
    var lst1 = new Line2List();
    int cnt = Count;
    for (int k = 0; k < cnt; k++)
		{
			bool flag = false;
			foreach (Line2 line in lst1)
			{
        // Reference comparison; a line already collected as the near-equal partner of an earlier
        // line is not used to collect more, so one of each near-equal group survives.
        if ((object) line == (object) this[k])
				{
					flag = true;
					break;
				}
			}
			if (!flag)
			{
				for (int n = 0; n < cnt; n++)
				{
          // Every other line that is near-equal to line k is queued for removal, while line k
          // itself stays unless an earlier line already queued it.
          if (n != k && this[k].NearEqual(this[n]))
						lst1.Add(this[n]);
				}
			}
		}
		foreach (Line2 line in lst1)
		{
			// Remove deletes only the first matching reference, so each queued entry removes one
			// occurrence.
			Remove(line);
		}
  }



///<summary>Transforms all the elements with a transformation matrix.</summary>
  public void Transform(Matrix4 matrix)
  {
    foreach (Line2 line in this)
    {
      // Lines are changed in place; as Line2 is a reference type, shared lines are changed in
      // every list that holds them, including clones made by Clone.
      line.Transform(matrix);
    }
  }



///<summary>Assumes capacity has been established.</summary>
	private void InternalAddRange(Line2[] array, int cnt)
	{
		// The array overload passes array.Length, so with IsUnique set the loop below checks
		// every element of the source array.
		if (cnt == 0)
			return;

    if (_data.IsUnique)
		{
			// Each value is checked against items already in this list and against the others
			// before it in the incoming array.
			for (int i=0; i < cnt; i++)
			{
				InternalValidate(array[i]);
				for (int j=0; j < i; j++)
					if (array[j] == array[i])
						throw new BaseNotSupportedException("The collection already contains an object with this reference.");
			}
		}
    // Growth happens once for the whole range, so at most one reallocation per call.
    if (_data.Count + cnt > _data.Items.Length)
      _data.EnsureCapacity(_data.Count + cnt);
    Array.Copy(array, 0, _data.Items, _data.Count, cnt);
    _data.Count += cnt;
	}

///<summary>Validates that the collection contains no duplicates.</summary>
	private void InternalValidate()
  {
    Line2[] items = _data.Items;
    // Walks from the last item down to index 1 and compares each position with the first index of
    // the same reference; index 0 is skipped because a first occurrence can never sit before it.
    for (int index = _data.Count - 1; index > 0; index--) // loop to get an index larger than 0
    {
      // IndexOf returns the lowest matching position, so a smaller result means an earlier copy of
      // this reference exists. For items {A, B, A}, index 2 finds A at 0 and throws.
      if (IndexOf(items[index]) < index) // compare index to the (first) index of the object reference. if it's smaller, then throw
        throw new InvalidOperationException("The collection already contains an object with this reference.");
    }
  }

///<summary>Validates that the value is not a duplicate on 'Add()'.</summary>
/// <exception cref="BaseNotSupportedException"/>
	private void InternalValidate(Line2 value)
	{
    if (IndexOf(value) >= 0)
			throw new BaseNotSupportedException("The collection already contains an object with this reference.");
	}

///<summary>Validates that the value is not a duplicate on 'set' indexer property.</summary>
/// <exception cref="BaseNotSupportedException"/>
	private void InternalValidate(Line2 value, int index)
	{
		// The value may already sit at the index being overwritten, which counts as no change and
		// is allowed.
		int num = IndexOf(value);
		if (num >= 0)
		{
			if (index == num)
				return;
			throw new BaseNotSupportedException("The collection already contains an object with this reference.");
		}
	}


///<summary>Structure that holds all pertinent internal data. This collection doesn't contain any property so
///that classes can inherit it and don't break ReadOnly collections.</summary>
  [Serializable]
  [NotObfuscate]
  sealed class Data
  {
    [NotObfuscate]
    public const int Capacity = 16;

    ///<summary>The current list items.</summary>
    [NotObfuscate]
    public Line2[] Items;

    ///<summary>The current count.</summary>
    [NotObfuscate]
    public int Count;

    ///<summary>The IsUnique property.</summary>
    [NotObfuscate]
    public bool IsUnique;

    public Data()
    {
    }

		public void ValidateCopyTo(Array array, int index)
		{
      if (array == null)
        throw new BaseArgumentNullException(R.Array);
      if (array.Rank > 1)
        throw new BaseArgumentException(R.Rank1, R.Array);
			// An empty list may be copied to index 0 of any array, even an empty one, which the
			// checks below would reject.
			if (index == 0 && Count == 0)
				return;
			if (index < 0)
				throw new BaseArgumentOutOfRangeException(R.Index, index, ExceptionMsg.MustBeGreaterOrEqualThanZero);
			if (index >= array.Length)
				throw new BaseArgumentException(R.IndexLess, R.Index);
			// The copy needs Count free slots starting at index; for an array of length 10 and
			// index 7, at most 3 items fit.
			if (Count > array.Length - index)
				throw new BaseArgumentException(R.NotFit, R.Array);
		}

///<summary>Grow to a given capacity.</summary>
  public void EnsureCapacity(int newCapacity)
  {
    // multiply list by 2
    int newSize = Items.Length == 0 ? Capacity : Items.Length * 2;
    // Growth doubles the current length, or starts at 16 from an empty array, but never stays
    // below the requested size. With a length of 10 and 25 requested, doubling gives 20, so 25 is
    // used.
    if (newSize < newCapacity)
      newSize = newCapacity;
    SetCapacity(newSize);
  }

///<summary>Custom SetCapacity() method, because it's not necessary to compare
///generic variables when using a specific type.</summary>
  public void SetCapacity(int value)
  {
    if (value == Items.Length)
      return;
    if (value == 0)
    {
      // A request for zero does not allocate a zero-length array; the list falls back to the
      // default capacity of 16, so Capacity after TrimToSize on an empty list reads 16, not 0.
      Items = new Line2[Capacity];
      return;
    }
    var destinationArray = new Line2[value];
    // Only the first Count slots are copied; everything past Count is expected to be null, which
    // Clear, RemoveAt and RemoveRange keep true.
    Array.Copy(Items, destinationArray, Count);
    Items = destinationArray;
  }
 }

///<summary>A specialized enumerator.</summary>
[Serializable]
sealed class Enumerator : ILine2Enumerator, IEnumerator
{
  readonly Data _data;
  int _count;
  int _index;

  internal Enumerator(Data data)
  {
    _data = data;
    _count = data.Count;
    _index = -1;
  }

///<summary>Current property.</summary>
  public Line2 Current
  {
    get
    {
      if (_index < 0 || _index >= _data.Count)
        throw new InvalidOperationException("Enum operation cannot happen.");
      return _data.Items[_index];
    }
  }

  object IEnumerator.Current
  {
    get { return Current; }
  }

///<summary>Move to the next item.</summary>
/// <exception cref="InvalidOperationException">Collection was modified -cannot enumerate if changed.</exception>
  public bool MoveNext()
  {
    // The count taken at creation is the only change check, so replacing an item through the
    // indexer, sorting or reversing while enumerating goes unnoticed; only a change in Count
    // throws.
    if (_count != _data.Count)
      throw new InvalidOperationException("Collection was modified.");
    // The index is incremented even when it passes the end, so once MoveNext has returned false
    // Current throws until Reset.
    return ++_index < _count;
  }

///<summary>Reset the iterator.</summary>
  public void Reset()
  {
    _count = _data.Count;
    _index = -1;
  }

  public void Dispose()
  {
  }
}

///<summary>A class that exposes a ReadOnly collection. Does not implement all methods.</summary>
sealed class ReadOnlyList : Line2List
{
  public ReadOnlyList(Data data) : base(data) { }

  public override int Capacity
  {
    get { return base.Capacity; }
    set { throw new BaseNotSupportedException("ReadOnly collections cannot be modified."); }
  }

  public override bool IsFixedSize
  {
    get { return true; }
  }

  public override bool IsReadOnly
  {
    get { return true; }
  }

  public override bool IsUnique
  {
    get { return base.IsUnique; }
    set { throw new BaseNotSupportedException("ReadOnly collections cannot be modified."); }
  }

  public override Line2 this[int index]
  {
    get { return base[index]; }
    set { throw new BaseNotSupportedException("ReadOnly collections cannot be modified."); }
  }

  public override int Add(Line2 value)
  {
    throw new BaseNotSupportedException("ReadOnly collections cannot be modified.");
  }

  public override void AddRange(Line2List collection)
  {
    throw new BaseNotSupportedException("ReadOnly collections cannot be modified.");
  }

  public override void AddRange(Line2[] array)
  {
    throw new BaseNotSupportedException("ReadOnly collections cannot be modified.");
  }

  public override void Clear()
  {
    throw new BaseNotSupportedException("ReadOnly collections cannot be modified.");
  }

  public override object Clone()
  {
    // The clone copies the item array, so the new read-only list no longer follows changes made
    // through the list it was taken from.
    return new ReadOnlyList( ((Line2List) base.Clone())._data );
  }

  public override void Insert(int index, Line2 value)
	{
		throw new BaseNotSupportedException("ReadOnly collections cannot be modified.");
	}

  public override void RemoveAt(int index)
  {
    throw new BaseNotSupportedException("ReadOnly collections cannot be modified.");
  }

  public override void RemoveRange(int index, int count)
  {
    throw new BaseNotSupportedException("ReadOnly collections cannot be modified.");
  }

  public override void Reverse()
  {
    throw new BaseNotSupportedException("ReadOnly collections cannot be modified.");
  }

  public override void Reverse(int index, int count)
  {
    throw new BaseNotSupportedException("ReadOnly collections cannot be modified.");
  }

  public override void Sort()
  {
    throw new BaseNotSupportedException("ReadOnly collections cannot be modified.");
  }

  public override void Sort(IComparer comparer)
  {
    throw new BaseNotSupportedException("ReadOnly collections cannot be modified.");
  }

  public override void Sort(int index, int count, IComparer comparer)
  {
    throw new BaseNotSupportedException("ReadOnly collections cannot be modified.");
  }

  public override void TrimToSize()
  {
    throw new BaseNotSupportedException("ReadOnly collections cannot be modified.");
  }
 }
}
}
