using System;
using System.Collections;

using Brivelin.MeltaBex.Public;
using Brivelin.PrilaZo;

namespace Brivelin.MeltaBex.Collections
{
  /// <summary>
  /// IList of Text3D.
  /// </summary>
  [Serializable()]
  public class Text3DList : IText3DList, IList, ICloneable
  {
    /// <summary>
    /// Data storage.
    /// </summary>
    [Serializable()]
    [NineRays.Obfuscator.NotObfuscate]
    private sealed class Data
    {
      /// <summary>
      /// Default size of array.
      /// </summary>
      [NineRays.Obfuscator.NotObfuscate]
      public const int _defaultCapacity = 16;

      /// <summary>
      /// Array of Text3D.
      /// </summary>
      [NineRays.Obfuscator.NotObfuscate]
      public Text3D[] Items;

      /// <summary>
      /// Count of items.
      /// </summary>
      [NineRays.Obfuscator.NotObfuscate]
      public int Count;

      /// <summary>
      /// List is unique flag.
      /// </summary>
      [NineRays.Obfuscator.NotObfuscate]
      public bool IsUnique;

      /// <summary>
      /// Constructor.
      /// </summary>
      public Data( )
      {
      }

      /// <summary>
      /// Verify incoming parameters.
      /// </summary>
      /// <param name="Array">Array.</param>
      /// <param name="Index">Index.</param>
      public void Verify( Array Array, int Index )
      {
        // Checks the target array before ICollection.CopyTo; the order matters because later
        // checks read Array.Length and Rank.
        if( Array == null ) 
        {
          throw new BaseArgumentNullException(SystemResources.Array);
        }
        if(Array.Rank > 1) 
        {
          throw new ArgumentException(SystemResources.Exception_ArrayRankMustBeOne, SystemResources.Array);
        }
        // Copying nothing to index 0 is accepted even for an empty target array, where the index
        // check below would otherwise reject it.
        if( Index == 0 ) 
        {
          if( Count == 0 ) 
          {
            return;
          }
        }
        if( Index < 0 ) 
        {
          throw new BaseArgumentOutOfRangeException(SystemResources.ArrayIndex, Index, SystemResources.Exception_NotNonNegativeNumber);
        }

        // Any non-zero count, or a non-zero index, needs the start index to fall inside the array.
        if( Index >= Array.Length ) 
        {
          throw new ArgumentException( SystemResources.Exception_NotValidIndex, SystemResources.ArrayIndex);
        }

        // Example: Count 5, array length 8, index 4 leaves only 4 slots, so the copy is rejected.
        if( Count > Array.Length - Index) 
        {
          throw new ArgumentException( SystemResources.Exception_InsufficientSpaceInArray, SystemResources.Array);
        }
      }

      /// <summary>
      /// Grow size to at least given number.
      /// </summary>
      /// <param name="capacity">New size.</param>
      public void EnsureCapacity( int capacity )
      {
        // Doubles the array, or starts at 16 when it is empty, so repeated Add calls cost
        // amortised constant time; a larger request, such as a bulk copy, wins over the doubled
        // size.
        int newcapacity = Items.Length == 0 ? _defaultCapacity : Items.Length * 2;
        if( newcapacity < capacity )
        {
          newcapacity = capacity;
        }
        SetCapacity( newcapacity );
      }

      /// <summary>
      /// Change size to given number.
      /// Activately change size.
      /// </summary>
      /// <param name="capacity">New size.</param>
      public void SetCapacity( int capacity )
      {
        // Items is never null after construction, so its length can be compared directly.
        if( capacity == Items.Length )
        {
          return;
        }
        // Zero is never honoured; trimming an empty list gives it 16 slots again, so Items keeps a
        // non-zero length.
        if (capacity == 0)
        {
          Items = new Text3D[_defaultCapacity];
          return;
        }
        // Only the first Count slots are copied; the caller must pass a capacity of at least Count
        // or Array.Copy will throw.
        Text3D[] newData = new Text3D[capacity];
        Array.Copy(Items, newData, Count);
        Items = newData;
      }


    } //class Data 

    /// <summary>
    /// Enumerator of list.
    /// </summary>
    [Serializable()]
    private sealed class Enumerator : IText3DEnumerator, IEnumerator
    {
      /// <summary>
      /// List data.
      /// </summary>
      private readonly Data _data;

      /// <summary>
      /// Count of elements when enumeration started.
      /// </summary>
      private int _count;

      /// <summary>
      /// Index of current element.
      /// </summary>
      private int _index;

      /// <summary>
      /// Constructor.
      /// </summary>
      /// <param name="data">List data.</param>
      internal Enumerator(Data data)
      {
        _data = data;
        // The count is snapshotted so MoveNext can detect Add or Remove calls made during
        // enumeration; replacing an element in place keeps the count and goes unnoticed.
        _count = data.Count;
        _index = -1;
      }

      /// <summary>
      /// Currect element.
      /// </summary>
      public Text3D Current 
      {
        get 
        { 
          // Before the first MoveNext, after the end, or after the list has shrunk, Current throws
          // instead of returning a stale slot.
          if(_index < 0 || _index >= _data.Count)
          {
            throw new InvalidOperationException(SystemResources.InvalidOperation_InvalidOperationOnEnumeration);
          }
          return _data.Items[_index];
        }
      }

      /// <summary>
      /// Current element.
      /// </summary>
      object IEnumerator.Current 
      {
        get { return Current; }
      }

      /// <summary>
      /// Move to next element.
      /// </summary>
      /// <returns>
      /// True if there is more elements.
      /// </returns>
      public bool MoveNext() 
      {
        if(_count != _data.Count)
        {
          throw new InvalidOperationException(SystemResources.InvalidOperation_EnumerationChanged);
        }
        // The index moves past the end on the last call, so Current then throws as required.
        return ++_index < _count;
      }

      /// <summary>
      /// Reset enumerator.
      /// </summary>
      public void Reset()
      {
        // Re-reads the count so enumeration can restart after the list has changed.
        _count = _data.Count;
        _index = -1;
      }

    } //Enumerator


    /// <summary>
    /// List that could not be modified.
    /// </summary>
    private sealed class ReadOnlyText3DList : Text3DList
    {
      /// <summary>
      /// Constructor.
      /// </summary>
      public ReadOnlyText3DList(Data dat): base(dat)
      {
      }

      /// <summary>
      /// Capacity of list.
      /// </summary>
      public override int Capacity 
      {
        get 
        {
          return base.Capacity;
        }
        set 
        {
          throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
        }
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
        get 
        {
          return base.IsUnique;
        }
        set 
        {
          throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
        }
      }

      public override Text3D this[int index] 
      {
        get 
        {
          return base[index];
        }
        set 
        {
          throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
        }
      }

      public override int Add(Text3D value)
      {
        throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
      }

      public override void AddRange(Text3DList collection)
      {
        throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
      }

      public override void AddRange(Text3D[] array)
      {
        throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
      }

      public override void Clear()
      {
        throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
      }

      public override object Clone()
      {
        // Clones the shared storage first, so the new read-only list no longer follows the source.
        return new Text3DList.ReadOnlyText3DList(((Text3DList)base.Clone())._data);
      }

      public override void Insert(int index, Text3D value)
      {
        throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
      }

      public override void RemoveAt(int index)
      {
        throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
      }

      public override void RemoveRange(int index, int count)
      {
        throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
      }

      public override void Reverse()
      {
        throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
      }

      public override void Reverse(int index, int count)
      {
        throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
      }

      public override void Sort()
      {
        throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
      }

      public override void Sort(IComparer comparer)
      {
        throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
      }

      public override void Sort(int index, int count, IComparer comparer)
      {
        throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
      }

      public override void TrimToSize()
      {
        throw new NotSupportedException(SystemResources.NotSupported_ReadOnlyCollection );
      }
    } //ReadOnlyText3DList

    [NineRays.Obfuscator.NotObfuscate]
    private readonly Data _data;


    /// <summary>
    /// Sepcial constructor.
    /// </summary>
    /// <param name="dat">List data.</param>
    private Text3DList(Data dat)
    {
      _data = dat;
    }
   
    /// <summary>
    /// Default constructor.
    /// </summary>
    public Text3DList()
    {
				_data = new Data();
				_data.Items = new Text3D[Data._defaultCapacity];
     }
    
    /// <summary>
    /// Constructor.
    /// Allocates memory for default count of elements.
    /// </summary>
    /// <param name="capacity">Number of elemnts.</param>
    public Text3DList(int capacity)
    {
      if(capacity < 0) 
      {
        throw new BaseArgumentOutOfRangeException(SystemResources.Capacity, capacity, SystemResources.Exception_NotNonNegativeNumber);
      }

      _data = new Data();
			// A capacity of 0 is allowed; the first Add then grows the array to 16 through
			// EnsureCapacity.
			_data.Items = new Text3D[capacity];
    }

    /// <summary>
    /// Constructor.
    /// Copy data to new list.
    /// </summary>
    /// <param name="collection">Original list.</param>
    public Text3DList(Text3DList collection)
    {
      if(collection == null)
      {
        throw new BaseArgumentNullException(SystemResources.Collection);
      }

      _data = new Data();
			// Sized exactly to the source count; an empty source gives a zero-length array that
			// the first Add grows.
			_data.Items = new Text3D[collection.Count];
			CopyFrom(collection._data.Items, collection.Count);
    }

    /// <summary>
    /// Constructor.
    /// Copy data to new list.
    /// </summary>
    /// <param name="array">Original list.</param>
    public Text3DList(Text3D[] array)
    {
      if(array == null)
      {
        throw new BaseArgumentNullException(SystemResources.Array);
      }

      _data = new Data();
			_data.Items = new Text3D[array.Length];
			CopyFrom(array, array.Length);
    }

    /// <summary>
    /// Array size.
    /// Could be more than number of elements.
    /// </summary>
    public virtual int Capacity 
    {
      get 
      {
        return _data.Items.Length;
      }
      set 
      {
        // Shrinking below Count would drop elements, so it is rejected; setting 0 on an empty list
        // results in 16 slots.
        if (value < _data.Count) 
        {
          throw new BaseArgumentOutOfRangeException(SystemResources.ArgumentOutOfRange_SmallCapacity, value, SystemResources.Exception_NotGreaterNumber);
        }
        _data.SetCapacity(value);
      }
    }

    /// <summary>
    /// Count of elements.
    /// </summary>
    public int Count 
    {
      get { return _data.Count; }
    }

    /// <summary>
    /// List could not be changed in size.
    /// </summary>
    public virtual bool IsFixedSize 
    {
      get { return false; }
    }

    /// <summary>
    /// List is Read Only or not.
    /// </summary>
    public virtual bool IsReadOnly 
    {
      get { return false; }
    }

    /// <summary>
    /// List is Synchronized or not.
    /// </summary>
    public bool IsSynchronized 
    {
      get { return false; }
    }

    /// <summary>
    /// All elements are unique?
    /// </summary>
    public virtual bool IsUnique 
    {
      get { return _data.IsUnique; }
      set 
      {
        if (value == _data.IsUnique) 
        {
          return;
        }
        
        // Switching uniqueness on checks the current contents first and throws on any duplicate;
        // switching it off needs no check.
        if (value) 
        {
          CheckForUniqueness();
        }
        _data.IsUnique = value;
      }
    }

    /// <summary>
    /// Element by index.
    /// </summary>
    public virtual Text3D this[int index] 
    {
      get 
      {
        if(index < 0)
        {
          throw new BaseArgumentOutOfRangeException(SystemResources.LowerBoundOfTarget, index, SystemResources.Exception_NotNonNegativeNumber);
        }

        if(index >= _data.Count)
        {
          throw new BaseArgumentOutOfRangeException(SystemResources.LowerBoundOfTarget, index, SystemResources.Exception_NotValidIndex);
        }

        return _data.Items[index];
      }

      set 
      {
        if(index < 0)
        {
          throw new BaseArgumentOutOfRangeException(SystemResources.LowerBoundOfTarget, index, SystemResources.Exception_NotNonNegativeNumber);
        }

        if(index >= _data.Count)
        {
          throw new BaseArgumentOutOfRangeException(SystemResources.LowerBoundOfTarget, index, SystemResources.Exception_NotValidIndex);
        }

        // Reassigning the same element to its own index is allowed; only a copy held at another
        // index throws.
        if( _data.IsUnique ) 
        {
          CheckForUniqueness(value, index);
        }

        _data.Items [index] = value;
      }
    }

    /// <summary>
    /// IList.Item.
    /// </summary>
    object IList.this[int index] 
    {
      get { return this[index]; }
      set { this[index] = (Text3D)value; }
    }

    /// <summary>
    /// Data for Synchronization.
    /// </summary>
    public object SyncRoot 
    {
      get { return _data; }
    }

    /// <summary>
    /// Add element in the end.
    /// </summary>
    /// <param name="value">Element to add.</param>
    /// <returns>Index of added element.</returns>
    public virtual int Add(Text3D value)
    {
      if( _data.IsUnique ) 
      {
        CheckForUniqueness(value);
      }

      int count = _data.Count;
      // Grows only when full, so the write below always lands in a free slot.
      if (count == _data.Items.Length) 
      {
        _data.EnsureCapacity(count + 1);
      }

      _data.Items[count] = value;
      // Post-increment returns the index just written and then grows the count.
      return _data.Count++;
    }

    /// <summary>
    /// IList.Add.
    /// </summary>
    /// <param name="value">Element to add.</param>
    /// <returns>Index of added element.</returns>
		int IList.Add(object value)
    {
			return Add((Text3D)value);
    }

    /// <summary>
    /// Add List to the end.
    /// </summary>
    /// <param name="collection">List to add.</param>
    public virtual void AddRange(Text3DList collection)
    {
      if(collection == null)
      {
        throw new BaseArgumentNullException(SystemResources.Collection);
      }

			CopyFrom(collection._data.Items, collection.Count);
    }

    /// <summary>
    /// Add Array to the end.
    /// </summary>
    /// <param name="array">Array to add.</param>
		public virtual void AddRange(Text3D[] array)
    {
      if(array == null)
      {
        throw new BaseArgumentNullException(SystemResources.Array);
      }

			CopyFrom(array, array.Length);
    }

    /// <summary>
    /// Binary search.
    /// </summary>
    /// <param name="value">Seaching element.</param>
    /// <param name="comparer">Comparer of elements.</param>
    /// <returns>Index of element.</returns>
		public int BinarySearch(Text3D value, IComparer comparer)
    {
      // The result follows Array.BinarySearch: a negative value is the bitwise complement of the
      // insertion point, and the list must already be sorted by the same comparer.
      return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
    }

    /// <summary>
    /// Binary search in selected range.
    /// </summary>
    /// <param name="index">Range start.</param>
    /// <param name="count">Common count.</param>
    /// <param name="value">Seaching element.</param>
    /// <param name="comparer">Comparer of elements.</param>
    /// <returns>Index of element.</returns>
		public int BinarySearch(int index, int count, Text3D value, IComparer comparer)
    {
			if (index < 0) 
			{
				throw new BaseArgumentOutOfRangeException(SystemResources.Exception_Index, index, SystemResources.Exception_NotNonNegativeNumber);
			}
			if (count < 0) 
			{
				throw new BaseArgumentOutOfRangeException(SystemResources.Exception_Count, count, SystemResources.Exception_NotNonNegativeNumber);
			}
			// Both values are already known to be non-negative here, so this rejects ranges past
			// Count, not past the array length.
			if (index + count > _data.Count) 
			{
				throw new ArgumentException(SystemResources.Exception_OutOfRange);
			}
      return Array.BinarySearch(_data.Items, index, count, value, comparer);
    }

    /// <summary>
    /// Clear elements.
    /// </summary>
    public virtual void Clear()
    {
      if( _data.Count == 0 )
      {
        return;
      }
      // Clears only the used slots so the old elements can be collected; capacity is kept.
      Array.Clear(_data.Items, 0, _data.Count);
      _data.Count = 0;
    }

    /// <summary>
    /// Clone.
    /// </summary>
    /// <returns>Copy of list.</returns>
    public virtual object Clone()
    {
      Text3DList res = new Text3DList(_data.Count);
      // Shallow copy: both lists then hold the same Text3D objects.
      Array.Copy(_data.Items, 0, res._data.Items, 0, _data.Count);
      res._data.Count = _data.Count;
      res._data.IsUnique = _data.IsUnique;
      return res;
    }

    /// <summary>
    /// Contains element?
    /// </summary>
    /// <param name="value">Seaching element.</param>
    /// <returns>Contains element?</returns>
		public bool Contains( Text3D value )
    {
      return IndexOf( value ) >= 0;
    }

    /// <summary>
    /// IList.Contains.
    /// </summary>
    /// <param name="value">Seaching element.</param>
    /// <returns>Contains element?</returns>
		bool IList.Contains(object value)
		{
      return Contains((Text3D)value);
		}

    /// <summary>
    /// Copy.
    /// Clone all elements.
    /// </summary>
    /// <returns>Copy.</returns>
    public Text3DList Copy()
    {
      int count = _data.Count;
      Text3DList res = new Text3DList(count);
      Text3D[] src = _data.Items;
      Text3D[] dest = res._data.Items;
      // Deep copy: each element is cloned, while null slots stay null in the new list.
      for( int idx = 0; idx < count; idx++ )
      {
        if( src[idx] != null )
        {
          dest[idx] = (Text3D)src[idx].Clone();
        }
      }
      // IsUnique is not carried over here, unlike Clone.
      res._data.Count = count;
      return res;
    }

    /// <summary>
    /// Copy to array.
    /// </summary>
    /// <param name="array">Destination.</param>
		public void CopyTo(Text3D[] array)
    {
      ((ICollection) this).CopyTo(array, 0);
    }

    /// <summary>
    /// Copy to array.
    /// </summary>
    /// <param name="array">Destination.</param>
    /// <param name="arrayIndex">Index to start.</param>
    public void CopyTo(Text3D[] array, int arrayIndex)
    {
      ((ICollection) this).CopyTo(array, arrayIndex);
    }

    /// <summary>
    /// ICollection.CopyTo().
    /// </summary>
    /// <param name="array">Destination.</param>
    /// <param name="index">Index to start.</param>
    void ICollection.CopyTo(Array array, int index)
    {
      _data.Verify( array, index );
      // Array.Copy also checks element types, so copying into an array of an incompatible element
      // type throws.
      Array.Copy(_data.Items, 0, array, index, _data.Count);
    }

    /// <summary>
    /// Return enumerator.
    /// </summary>
    /// <returns>Enumerator.</returns>
    public IText3DEnumerator GetEnumerator() 
    {
      return new Enumerator( _data );
    }

    /// <summary>
    /// IEnumerable.GetEnumerator.
    /// </summary>
    /// <returns>Enumerator.</returns>
    IEnumerator IEnumerable.GetEnumerator() 
    {
      return (IEnumerator)GetEnumerator();
    }

    /// <summary>
    /// IndexOf.
    /// </summary>
    /// <param name="value">Seaching element.</param>
    /// <returns>Index of element.</returns>
    public int IndexOf(Text3D value)
    {
      int count = _data.Count; 
      Text3D[] items = _data.Items;
				if (value == null) 
				{
					for(int idx = 0; idx < count; idx++)
					{
						if (items[idx] == null)
						{
							return idx;
						}
					}
					return -1;
				}

      for(int idx = 0; idx < count; idx++)
      {
        // Matches by reference, not by Equals, so an equal but distinct Text3D is not found;
        // Contains, Remove and the uniqueness checks share this rule.
        if((object)value == (object)items[idx])
        {
          return idx;
        }
      }
      return -1;
    }

    /// <summary>
    /// IList.IndexOf.
    /// </summary>
    /// <param name="value">Seaching element.</param>
    /// <returns>Index of found element.</returns>
    int IList.IndexOf(object value)
    {
      return IndexOf((Text3D)value);
    }

    /// <summary>
    /// Insert element at index.
    /// </summary>
    /// <param name="index">Index to insert.</param>
    /// <param name="value">Element to insert.</param>
    public virtual void Insert(int index, Text3D value)
    {
      int count = _data.Count;

      if(index < 0)
      {
        throw new BaseArgumentOutOfRangeException(SystemResources.LowerBoundOfTarget, index, SystemResources.Exception_NotNonNegativeNumber);
      }

      // Index equal to Count is allowed and appends at the end.
      if(index > count)
      {
        throw new BaseArgumentOutOfRangeException(SystemResources.LowerBoundOfTarget, index, SystemResources.Exception_NotUpperNumber);
      }

      if( _data.IsUnique ) 
      {
        CheckForUniqueness(value);
      }

      if (count == _data.Items.Length) 
      {
        _data.EnsureCapacity(count + 1);
      }
      if (index < count)
      {
        // Shifts the tail right by one, from the end backwards, to free the slot at index.
        Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
      }
      _data.Items[index] = value;
      _data.Count ++;
    }
    
    /// <summary>
    /// IList.Insert
    /// </summary>
    /// <param name="index">Index to insert.</param>
    /// <param name="value">Element to insert.</param>
    void IList.Insert(int index, object value)
    {
      Insert(index, (Text3D)value);
    }

    /// <summary>
    /// Return ReadOnly version of list.
    /// </summary>
    /// <param name="collection">List.</param>
    /// <returns>ReadOnly version.</returns>
    public static Text3DList ReadOnly(Text3DList collection)
    {
      if(collection == null)
      {
        throw new BaseArgumentNullException(SystemResources.Collection);
      }

      // Returns a view over the same storage, not a copy.
      return new ReadOnlyText3DList(collection._data);
    }

    /// <summary>
    /// Remove.
    /// </summary>
    /// <param name="value">Element for remove.</param>
    public void Remove(Text3D value)
    {
      int index = IndexOf(value);
      if (index >= 0)
      {
        RemoveAt(index);
      }
    }

    /// <summary>
    /// IList.Remove
    /// </summary>
    /// <param name="value">Element for remove.</param>
    void IList.Remove(object value)
    {
      Remove((Text3D)value);
    }

    /// <summary>
    /// Remove by index.
    /// </summary>
    /// <param name="index">Index for remove.</param>
    public virtual void RemoveAt(int index)
    {
      if(index < 0)
      {
        throw new BaseArgumentOutOfRangeException(SystemResources.LowerBoundOfTarget, index, SystemResources.Exception_NotNonNegativeNumber);
      }

      if(index >= _data.Count)
      {
        throw new BaseArgumentOutOfRangeException(SystemResources.LowerBoundOfTarget, index, SystemResources.Exception_NotValidIndex);
      }
      
      // The count is decremented first, so count now names the last used slot, which the shift
      // vacates.
      int count = --_data.Count;
      Text3D[] items = _data.Items;
      if (index < count)
      {
        Array.Copy(items, index + 1, items, index, count - index);
      }
      // The freed slot is cleared so it no longer holds a reference.
      items[count] = null;
    }

    /// <summary>
    /// Remove range of indexes.
    /// </summary>
    /// <param name="index">Start of range.</param>
    /// <param name="count">Count.</param>
    public virtual void RemoveRange(int index, int count)
    {
			if (index < 0) 
			{
				throw new BaseArgumentOutOfRangeException(SystemResources.Exception_Index, index, SystemResources.Exception_NotNonNegativeNumber);
			}
			if (count < 0) 
			{
				throw new BaseArgumentOutOfRangeException(SystemResources.Exception_Count, count, SystemResources.Exception_NotNonNegativeNumber);
			}
			if (index + count > _data.Count) 
			{
				throw new ArgumentException(SystemResources.Exception_OutOfRange);
			}

			if(count == 0)
			{
				return;
			}

      // Example: Count 10, index 2, count 3 gives Count 7, moves items 5..9 down to 2..6, then
      // clears slots 7..9.
      _data.Count -= count;

      if (index < _data.Count) 
      {
				Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
			}
			
			Array.Clear(_data.Items, _data.Count, count);
    }

    /// <summary>
    /// Reverse.
    /// </summary>
    public virtual void Reverse()
    {
      if( _data.Count > 1 )
      {
        Array.Reverse(_data.Items, 0, _data.Count);
      }
    }

		/// <summary>
		/// Reverse.
		/// </summary>
    public virtual void Reverse(int index, int count)
    {
			if (index < 0) 
			{
				throw new BaseArgumentOutOfRangeException(SystemResources.Exception_Index, index, SystemResources.Exception_NotNonNegativeNumber);
			}
			if (count < 0) 
			{
				throw new BaseArgumentOutOfRangeException(SystemResources.Exception_Count, count, SystemResources.Exception_NotNonNegativeNumber);
			}
			if (index + count > _data.Count) 
			{
				throw new ArgumentException(SystemResources.Exception_OutOfRange);
			}

      // Ranges of zero or one element are left as they are.
      if( count > 1 && _data.Count > 1 )
      {
        Array.Reverse(_data.Items, index, count);
      }
    }

    /// <summary>
    /// Sort.
    /// </summary>
    public virtual void Sort()
    {
      if( _data.Count > 1 ) 
      {
				// With no comparer each element must implement IComparable, or Array.Sort throws
				// InvalidOperationException.
				Array.Sort(_data.Items, 0, _data.Count);
      }
    }

    /// <summary>
    /// Sort.
    /// </summary>
    /// <param name="comparer">Comparer.</param>
    public virtual void Sort(IComparer comparer)
    {
      if( _data.Count > 1 ) 
      {
        Array.Sort(_data.Items, 0, _data.Count, comparer);
      }
    }

    /// <summary>
    /// Sort.
    /// </summary>
    /// <param name="index">Start of range.</param>
    /// <param name="count">Count.</param>
    /// <param name="comparer">Comparer.</param>
    public virtual void Sort(int index, int count, IComparer comparer)
    {
			if (index < 0) 
			{
				throw new BaseArgumentOutOfRangeException(SystemResources.Exception_Index, index, SystemResources.Exception_NotNonNegativeNumber);
			}
			if (count < 0) 
			{
				throw new BaseArgumentOutOfRangeException(SystemResources.Exception_Count, count, SystemResources.Exception_NotNonNegativeNumber);
			}
			if (index + count > _data.Count) 
			{
				throw new ArgumentException(SystemResources.Exception_OutOfRange);
			}
      if( count > 1 && _data.Count > 1 )
      {
        Array.Sort(_data.Items, index, count, comparer);
      }
    }

    /// <summary>
    /// To array.
    /// </summary>
    /// <returns>Array of elements.</returns>
    public Text3D[] ToArray()
    {
      Text3D[] array = new Text3D[_data.Count];
      Array.Copy(_data.Items, array, _data.Count);
      return array;
    }

    /// <summary>
    /// Change capacity to  count of elements.
    /// </summary>
    public virtual void TrimToSize()
    {
      // Capacity ends at Count, except an empty list, which SetCapacity resets to 16 slots.
      _data.SetCapacity(_data.Count);
    }

    /// <summary>
    /// Copy data from array.
    /// </summary>
    /// <param name="array">Source.</param>
    /// <param name="count">Elements count.</param>
		private void CopyFrom(Text3D[] array, int count)
		{
			if(count == 0)
			{
				return;
			}
			if( _data.IsUnique ) 
			{
        // Checks the first count items of the source array against elements
        // already stored and against each other.
        for( int idx = 0; idx < count; idx++ )
        {
          CheckForUniqueness(array[idx]);
          for( int j = 0; j < idx; j++ )
          {
            if((object)array[idx] == (object)array[j])
            {
              throw new NotSupportedException(SystemResources.NotSupported_SetAttempt);
            }
          }
        }
			}
			
			if (_data.Count + count > _data.Items.Length) 
			{
				// The check above has already run, so a duplicate throws before any element is
				// copied.
				_data.EnsureCapacity(_data.Count + count);
			}
			Array.Copy(array, 0, _data.Items, _data.Count, count);
			_data.Count += count;
		}
    
    /// <summary>
    /// Check array for unique elements.
    /// </summary>
    private void CheckForUniqueness()
    {
      Text3D[] items = _data.Items;
      // Each element is compared with earlier ones; IndexOf returning a smaller index means an
      // earlier duplicate. Index 0 needs no check.
      for (int idx = _data.Count - 1; idx > 0; idx--)
      {
        if (IndexOf(items[idx]) < idx)
        {
          throw new InvalidOperationException(SystemResources.InvalidOperation_NonUniqueElement);
        }
      }
    }
    
    /// <summary>
    /// Verify incoming element for possible repeat.
    /// </summary>
    /// <param name="item">Element.</param>
    private void CheckForUniqueness(Text3D item)
    {
      if (IndexOf(item) >= 0)
      {
        throw new NotSupportedException(SystemResources.NotSupported_SetAttempt);
      }
    }
    
    /// <summary>
    /// Verify incoming element and index for possible repeat.
    /// </summary>
    /// <param name="item">Element.</param>
    /// <param name="index">Index.</param>
    private void CheckForUniqueness(Text3D item, int index)
    {
      int oldIndex = IndexOf(item);
      if (oldIndex >= 0)
      {
        if (oldIndex != index) 
        {
          throw new NotSupportedException(SystemResources.NotSupported_SetAttempt);
        }
      }
    }
  } //class Text3DList
} //namespace Brivelin.MeltaBex.Collections
