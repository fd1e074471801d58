namespace Brivelin.CyAEC.Collections
{
  using System;
  using System.Collections;
  using Brivelin.CyCore;
  using Brivelin.CyAEC.Elements;
  
  /// <summary>
  /// Represents a list of BaseOpening objects with various utility methods.
  /// </summary>
  [Serializable]
  public class BaseOpeningList : IBaseOpeningList, IBaseOpeningCollection, IList, ICollection, IEnumerable, ICloneable
  {
    #region Construction
    private BaseOpeningList(Data data)
    {
      _data = data;
    }
    
    /// <summary>
    /// Creates an empty list.
    /// </summary>
    public BaseOpeningList()
    {
      _data = new Data();
      _data.Items = new BaseOpening[Data.DefaultCapacity];
    }
    
    /// <summary>
    /// Creates an empty list with the specified capacity.
    /// </summary>
    public BaseOpeningList(int capacity)
    {
      // A capacity of zero is accepted here and gives a zero-length array. The first Add then
      // grows it to DefaultCapacity.
      if (capacity < 0)
        throw new ArgumentOutOfRangeException(A.PP.L(56488), capacity, A.PP.L(55977));
      
      _data = new Data();
      _data.Items = new BaseOpening[capacity];
    }
    
    /// <summary>
    /// Creates a copy of another list.
    /// </summary>
    public BaseOpeningList(BaseOpeningList collection)
    {
      if (collection == null)
        throw new ArgumentNullException(A.PP.L(56101));
      
      _data = new Data();
      // The backing array is sized exactly to the source, so no growth happens during the copy.
      _data.Items = new BaseOpening[collection.Count];
      Add(collection._data.Items, collection.Count);
    }
    
    /// <summary>
    /// Creates a list from an array.
    /// </summary>
    public BaseOpeningList(BaseOpening[] array)
    {
      if (array == null)
        throw new ArgumentNullException(A.PP.L(56122));
      
      _data = new Data();
      // The backing array is sized exactly to the source array.
      _data.Items = new BaseOpening[array.Length];
      Add(array, array.Length);
    }
    #endregion
    
    #region Properties
    /// <summary>
    /// Retrieves or sets the capacity of the list.
    /// An exception is thrown if capacity is less than number of elements in the list.
    /// </summary>
    public virtual int Capacity {
      get { return _data.Items.Length; }
      set {
        // Shrinking below Count would lose elements, so it is rejected.
        if (value < _data.Count) {
          throw new ArgumentOutOfRangeException(
              A.PP.L(55884), value, A.PP.L(55901));
        }
        
        _data.Resize(value);
      }
    }
    
    /// <summary>
    /// Retrieves the number of elements in the list.
    /// </summary>
    public int Count {
      get { return _data.Count; }
    }
  
    /// <summary>
    /// This is defined for IList interface.
    /// </summary>
    public virtual bool IsFixedSize {
      get { return false; }
    }
  
    /// <summary>
    /// This is defined for IList interface.
    /// </summary>
    public virtual bool IsReadOnly {
      get { return false; }
    }
    
    /// <summary>
    /// This is defined for IList interface.
    /// Note it always returns false.
    /// </summary>
    public bool IsSynchronized {
      get { return false; }
    }
    
    /// <summary>
    /// Retrieves or sets whether the list rejects duplicate elements.
    /// Setting it to true throws if the list already contains duplicates.
    /// If Unique is set to false, nothing is done other than changing the property.
    /// </summary>
    public virtual bool IsUnique {
      get { return _data.IsUnique; }
      set {
        // Returns early when the value does not change, so the list is not rescanned.
        if (value == _data.IsUnique)
          return;
        
        // Turning uniqueness on scans the existing items first. If the scan throws, the flag keeps
        // its old value.
        if (value)
          Check();
        
        _data.IsUnique = value;
      }
    }
    
    /// <summary>
    /// Retrieves or sets an element at the specified index.
    /// </summary>
    public virtual BaseOpening this[int index] {
      get {
        if (index < 0) {
          throw new ArgumentOutOfRangeException(
              A.PP.L(55966), index, A.PP.L(55977));
        }
        
        if (index >= _data.Count) {
          throw new ArgumentOutOfRangeException(
              A.PP.L(55966), index, A.PP.L(56034));
        }
        
        return _data.Items[index];
      }
      
      set {
        if (index < 0) {
          throw new ArgumentOutOfRangeException(
              A.PP.L(55966), index, A.PP.L(55977));
        }
        
        if (index >= _data.Count) {
          throw new ArgumentOutOfRangeException(
              A.PP.L(55966), index, A.PP.L(56034));
        }
        
        // Check(value, index) is used instead of Check(value) so that storing the element already
        // at this index is accepted.
        if (_data.IsUnique)
          Check(value, index);
        
        _data.Items[index] = value;
      }
    }
    
    /// <summary>
    /// This is defined for IList interface.
    /// </summary>
    object IList.this[int index] {
      get { return this[index]; }
      set { this[index] = (BaseOpening)value; }
    }
    
    /// <summary>
    /// This is defined for IList interface.
    /// </summary>
    public object SyncRoot {
      // Returns the shared Data object, so a list and its read-only wrappers lock on the same
      // root.
      get { return _data; }
    }
    #endregion
    
    #region Members
    /// <summary>
    /// Adds an element to the list.
    /// </summary>
    public virtual int Add(BaseOpening value)
    {
      if (_data.IsUnique)
        Check(value);
      
      int count = _data.Count;
      
      // Capacity grows only when the backing array is full; see Grow for how much.
      if (count == _data.Items.Length)
        _data.Grow(count + 1);
      
      _data.Items[count] = value;
      // The post-increment returns the index the value was stored at, as IList.Add requires.
      return _data.Count++;
    }
  
    int IList.Add(object value) { return Add((BaseOpening)value); }
  
    /// <summary>
    /// Adds an elements to the end of the list.
    /// </summary>
    public virtual void AddRange(BaseOpeningList collection)
    {
      if (collection == null)
        throw new ArgumentNullException(A.PP.L(56101));
      
      Add(collection._data.Items, collection.Count);
    }
    
    /// <summary>
    /// Adds elements from an array to the end of the list.
    /// </summary>
    public virtual void AddRange(BaseOpening[] array)
    {
      if (array == null)
        throw new ArgumentNullException(A.PP.L(56122));
      
      Add(array, array.Length);
    }
    
    /// <summary>
    /// Searches the list for a given element using a binary search algorithm.
    /// </summary>
    public int BinarySearch(BaseOpening value, IComparer comparer)
    {
      return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
    }
    
    /// <summary>
    /// Searches a section of the list for a given element using a binary search algorithm.
    /// </summary>
    public int BinarySearch(int index, int count, BaseOpening value, IComparer comparer)
    {
      if (index < 0) {
        throw new ArgumentOutOfRangeException(
            A.PP.L(55966), index, A.PP.L(55977));
      }
      
      if (count < 0) {
        throw new ArgumentOutOfRangeException(
            A.PP.L(56133), count, A.PP.L(55977));
      }
      
      // index and count must describe a range inside the first Count items. For example, with 5
      // items, index 3 and count 2 is accepted, but count 3 is rejected.
      if (index + count > _data.Count)
        throw new ArgumentException(A.PP.L(56144));
      
      return Array.BinarySearch(_data.Items, index, count, value, comparer);
    }
    
    /// <summary>
    /// Clears the contents of the list.
    /// </summary>
    public virtual void Clear()
    {
      // Returns early on an empty list. Otherwise only the used slots are cleared, and capacity is
      // kept.
      if (_data.Count == 0)
        return;
      
      Array.Clear(_data.Items, 0, _data.Count);
      _data.Count = 0;
    }
    
    /// <summary>
    /// Creates a shallow copy of the list.
    /// </summary>
    public virtual object Clone()
    {
      BaseOpeningList clone = new BaseOpeningList(_data.Count);
      Array.Copy(_data.Items, 0, clone._data.Items, 0, _data.Count);
      clone._data.Count = _data.Count;
      // Clone keeps the IsUnique setting. The copied items are the same references.
      clone._data.IsUnique = _data.IsUnique;
      return clone;
    }
    
    /// <summary>
    /// Determines whether a given element is in the list.
    /// </summary>
    public bool Contains(BaseOpening value)
    {
      return (IndexOf(value) >= 0);
    }
    
    bool IList.Contains(object value) { return Contains((BaseOpening)value); }
    
    /// <summary>
    /// Creates a deep copy of the list.
    /// </summary>
    public BaseOpeningList Copy()
    {
      int count = _data.Count;
      BaseOpeningList clone = new BaseOpeningList(count);
      BaseOpening[] src = _data.Items;
      BaseOpening[] dst = clone._data.Items;
      for (int index=0 ; index < count ; index++) {
        // Null entries stay null. Every other element is duplicated through its own Clone.
        if (src[index] != null)
          dst[index] = (BaseOpening)src[index].Clone();
      }
      clone._data.Count = count;
      return clone;
    }
  
    /// <summary>
    /// Copies the list to an array.
    /// </summary>
    public void CopyTo(BaseOpening[] array)
    {
      ((ICollection)this).CopyTo(array, 0);
    }
    
    /// <summary>
    /// Copies the list to an array.
    /// </summary>
    public void CopyTo(BaseOpening[] array, int arrayIndex)
    {
      ((ICollection)this).CopyTo(array, arrayIndex);
    }
    
    void ICollection.CopyTo(Array array, int arrayIndex)
    {
      _data.Check(array, arrayIndex);
      // Only the first Count items are copied, not the unused capacity.
      Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
    }
    
    /// <summary>
    /// Creates an enumerator for this list.
    /// </summary>
    public IBaseOpeningEnumerator GetEnumerator()
    {
      return new Enumerator(_data);
    }
    
    IEnumerator IEnumerable.GetEnumerator() { return (IEnumerator)GetEnumerator(); }
    
    /// <summary>
    /// Returns the index of a given element.
    /// The result is -1 if the value is not in the list.
    /// </summary>
    public int IndexOf(BaseOpening value)
    {
      int count = _data.Count;
      BaseOpening[] array = _data.Items;
      
      // Null is searched for separately so no comparison is made against a null value.
      if (value == null) {
        for (int index=0 ; index < count ; index++) {
          if (array[index] == null)
            return index;
        }
        
        return -1;
      }
      
      for (int index=0 ; index < count ; index++) {
        // Matching uses the == operator on BaseOpening, not Equals.
        if (value == array[index])
          return index;
      }
      
      return -1;
    }
  
    int IList.IndexOf(object value) { return IndexOf((BaseOpening)value); }

    /// <summary>
    /// Inserts an element into the list at the specified index.
    /// </summary>
    public virtual void Insert(int index, BaseOpening value)
    {
      int count = _data.Count;
      
      if (index < 0) {
        throw new ArgumentOutOfRangeException(
            A.PP.L(55966), index, A.PP.L(55977));
      }
      
      // index may equal Count, which inserts at the end.
      if (index > count) {
        throw new ArgumentOutOfRangeException(
            A.PP.L(55966), index, A.PP.L(56231));
      }
      
      if (_data.IsUnique)
        Check(value);
      
      if (count == _data.Items.Length)
        _data.Grow(count + 1);
      
      // Shifts the items from index onward up by one. When index equals Count, the value is simply
      // appended.
      if (index < count)
        Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
      
      _data.Items[index] = value;
      _data.Count++;
    }
    
    void IList.Insert(int index, object value) { Insert(index, (BaseOpening)value); }
    
    /// <summary>
    /// Returns a read-only wrapper around a list.
    /// Any attempt to modify the content of the parent list is
    /// also conveyed to the read-only list.
    /// </summary>
    public static BaseOpeningList ReadOnly(BaseOpeningList collection)
    {
      if (collection == null)
        throw new ArgumentNullException(A.PP.L(56101));
      
      // The wrapper shares this list's Data, so later changes to the original list are visible
      // through it. It has no copy of its own.
      return new ReadOnlyList(collection._data);
    }
    
    /// <summary>
    /// Removes the first occurrence of a given element from the list.
    /// </summary>
    public void Remove(BaseOpening value)
    {
      int index = IndexOf(value);
      
      if (index >= 0)
        RemoveAt(index);
    }
    
    void IList.Remove(object value) { Remove((BaseOpening)value); }
    
    /// <summary>
    /// Removes the element at the specified index.
    /// </summary>
    public virtual void RemoveAt(int index)
    {
      if (index < 0) {
        throw new ArgumentOutOfRangeException(
            A.PP.L(55966), index, A.PP.L(55977));
      }
      
      if (index >= _data.Count) {
        throw new ArgumentOutOfRangeException(
            A.PP.L(55966), index, A.PP.L(56034));
      }
      
      // Count is decremented first, so count is the index of the last slot after the shift.
      int count = --_data.Count;
      BaseOpening[] array = _data.Items;
      
      if (index < count)
        Array.Copy(array, index + 1, array, index, count - index);
      
      // Clears the now-unused last slot so the backing array no longer holds a reference to the
      // removed element.
      array[count] = null;
    }
  
    /// <summary>
    /// Removes a range of elements from the list.
    /// </summary>
    public virtual void RemoveRange(int index, int count)
    {
      if (index < 0) {
        throw new ArgumentOutOfRangeException(
            A.PP.L(55966), index, A.PP.L(55977));
      }
      
      if (count < 0) {
        throw new ArgumentOutOfRangeException(
            A.PP.L(56133), count, A.PP.L(55977));
      }
      
      if (index + count > _data.Count)
        throw new ArgumentException(A.PP.L(56144));
      
      if (count == 0)
        return;
      
      // Example: with 10 items, removing index 2 and count 3 sets Count to 7. The 5 items from
      // index 5 move down to index 2, and slots 7 to 9 are cleared.
      _data.Count -= count;
      
      if (index < _data.Count)
        Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
      
      Array.Clear(_data.Items, _data.Count, count);
    }
    
    /// <summary>
    /// Reverses the sequence of the elements in the entire list.
    /// </summary>
    public virtual void Reverse()
    {
      if (_data.Count > 1)
        Array.Reverse(_data.Items, 0, _data.Count);
    }
  
    /// <summary>
    /// Reverses the sequence of the elements in the specified range.
    /// </summary>
    public virtual void Reverse(int index, int count)
    {
      if (index < 0) {
        throw new ArgumentOutOfRangeException(
            A.PP.L(55966), index, A.PP.L(55977));
      }
      
      if (count < 0) {
        throw new ArgumentOutOfRangeException(
            A.PP.L(56133), count, A.PP.L(55977));
      }
      
      if (index + count > _data.Count)
        throw new ArgumentException(A.PP.L(56144));
  
      // A range of zero or one element needs no reversing.
      if (count > 1 && _data.Count > 1)
        Array.Reverse(_data.Items, index, count);
    }
  
    /// <summary>
    /// Sorts the elements in the list -- uses the default comparer.
    /// </summary>
    public virtual void Sort()
    {
      if (_data.Count > 1) {
        // Only the first Count slots are sorted, so unused null slots stay at the end.
        Array.Sort(_data.Items, 0, _data.Count);
      }
    }
  
    /// <summary>
    /// Sorts the elements in the list -- uses a comparer.
    /// </summary>
    public virtual void Sort(IComparer comparer)
    {
      if (_data.Count > 1) {
        Array.Sort(_data.Items, 0, _data.Count, comparer);
      }
    }
    
    /// <summary>
    /// Sorts the elements in a section of the list -- uses a comparer.
    /// </summary>
    public virtual void Sort(int index, int count, IComparer comparer)
    {
      if (index < 0) {
        throw new ArgumentOutOfRangeException(
            A.PP.L(55966), index, A.PP.L(55977));
      }
      
      if (count < 0) {
        throw new ArgumentOutOfRangeException(
            A.PP.L(56133), count, A.PP.L(55977));
      }
      
      if (index + count > _data.Count)
        throw new ArgumentException(A.PP.L(56144));
      
      // A range of zero or one element is already sorted.
      if (count > 1 && _data.Count > 1) {
        Array.Sort(_data.Items, index, count, comparer);
      }
    }
    
    /// <summary>
    /// Converts the content of the list to an array.
    /// </summary>
    public BaseOpening[] ToArray()
    {
      BaseOpening[] array = new BaseOpening[_data.Count];
      Array.Copy(_data.Items, array, _data.Count);
      return array;
    }
    
    /// <summary>
    /// Trims the excessive capacity of the list (down to the number of elements).
    /// </summary>
    public virtual void TrimToSize()
    {
      _data.Resize(_data.Count);
    }
    
    private void Add(BaseOpening[] items, int count)
    {
      // Nothing is copied when count is zero, and no uniqueness scan is made.
      if (count == 0)
        return;
      
      if (_data.IsUnique) {
        for (int index=0 ; index < count ; index++) {
          Check(items[index]);
          for (int j=0 ; j < index ; j++)
            if (items[index] == items[j])
              throw new NotSupportedException(A.PP.L(56381));
        }
      }
      
      // Grows the array once for the whole batch rather than once per item.
      if (_data.Count + count > _data.Items.Length) {
        _data.Grow(_data.Count + count);
      }
      
      Array.Copy(items, 0, _data.Items, _data.Count, count);
      _data.Count += count;
    }
    
    private void Check()
    {
      BaseOpening[] array = _data.Items;
      
      // The loop stops before index 0. IndexOf returns the earliest match, so a result below index
      // means an equal element appears earlier. The first element has nothing before it to compare
      // against.
      for (int index = _data.Count-1 ; index > 0 ; index--) {
        if (IndexOf(array[index]) < index)
          throw new InvalidOperationException(A.PP.L(56290));
      }
    }

    private void Check(BaseOpening value)
    {
      if (IndexOf(value) >= 0)
        throw new NotSupportedException(A.PP.L(56381));
    }
    
    private void Check(BaseOpening value, int newIndex)
    {
      // Finding the value at newIndex itself is allowed, so assigning an element back to its own
      // slot does not count as a duplicate.
      int index = IndexOf(value);
      
      if (index >= 0) {
        if (index != newIndex)
          throw new NotSupportedException(A.PP.L(56381));
      }
    }
    #endregion
    
    #region Data
    [Serializable]
    [NineRays.Obfuscator.NotObfuscateAttribute]
    private sealed class Data
    {
      [NineRays.Obfuscator.NotObfuscateAttribute]
      public const int DefaultCapacity = 16;
      
      [NineRays.Obfuscator.NotObfuscateAttribute]
      public BaseOpening[] Items;
      [NineRays.Obfuscator.NotObfuscateAttribute]
      public int Count;
      [NineRays.Obfuscator.NotObfuscateAttribute]
      public bool IsUnique;

      public Data() { }
      
      public void Check(Array array, int arrayIndex)
      {
        if (array == null)
          throw new ArgumentNullException(A.PP.L(56122));
        
        if (array.Rank > 1)
          throw new ArgumentException(A.PP.L(88004), A.PP.L(56122));
        
        // Returns early when there is nothing to copy, so an empty list can be copied into an
        // empty array. Without this, the arrayIndex >= Length test below would throw.
        if (arrayIndex == 0 && Count == 0)
          return;
        
        if (arrayIndex < 0) {
          throw new ArgumentOutOfRangeException(
              A.PP.L(88077), arrayIndex,
              A.PP.L(55977));
        }
        
        if (arrayIndex >= array.Length) {
          throw new ArgumentException(
              A.PP.L(88098),
              A.PP.L(88077));
        }
        
        // The target must have room for all Count items starting at arrayIndex.
        if (Count > array.Length - arrayIndex) {
          throw new ArgumentException(
              A.PP.L(88179),
              A.PP.L(56122));
        }
      }
      
      public void Grow(int newCount)
      {
        int num = ((this.Items.Length != 0) ? (this.Items.Length * 2) : DefaultCapacity);
        
        if (num < newCount)
          num = newCount;
        
        Resize(num);
      }
      
      public void Resize(int newCapacity)
      {
        if (newCapacity == this.Items.Length)
          return;
        
        // A zero capacity still allocates DefaultCapacity slots, so TrimToSize on an empty list
        // leaves 16 slots, not 0.
        if (newCapacity == 0) {
          this.Items = new BaseOpening[DefaultCapacity];
          return;
        }
        
        BaseOpening[] items = new BaseOpening[newCapacity];
        Array.Copy(this.Items, items, this.Count);
        this.Items = items;
      }
    }
    
    [NineRays.Obfuscator.NotObfuscateAttribute]
    private readonly Data _data;
    #endregion
    
    #region Enumerator
    [Serializable]
    private sealed class Enumerator : IBaseOpeningEnumerator, IEnumerator
    {
      private readonly Data _data;
      private int _count;
      private int _index;
      
      internal Enumerator(Data data)
      {
        _data = data;
        // Remembers the Count at creation. MoveNext throws if Count differs, so adding or removing
        // items during enumeration is detected.
        _count = data.Count;
        _index = -1;
      }
  
      public BaseOpening Current {
        get {
          // Checked against the live Count, so Current throws before the first MoveNext and after
          // the end.
          if (_index < 0 || _index >= _data.Count)
            throw new InvalidOperationException(A.PP.L(88286));
          
          return _data.Items[_index];
        }
      }
  
      object IEnumerator.Current {
        get { return Current; }
      }
      
      public bool MoveNext()
      {
        if (_count != _data.Count)
          throw new InvalidOperationException(A.PP.L(88371));
        
        return (++_index < _count);
      }
      
      public void Reset()
      {
        // Reset takes a new Count snapshot, so enumeration can restart after the list has changed.
        _count = _data.Count;
        _index = -1;
      }
    }
    #endregion
    
    #region ReadOnlyList
    /// <summary>
    /// A view over another list's Data. Every mutating member throws NotSupportedException, and
    /// reading members use the shared data.
    /// </summary>
    private sealed class ReadOnlyList : BaseOpeningList
    {
      public ReadOnlyList(Data data) : base(data)
      {
      }
      
      public override int Capacity {
        get { return base.Capacity; }
        set { throw new NotSupportedException(A.PP.L(88478)); }
      }
      
      public override bool IsFixedSize {
        get { return true; }
      }
      
      public override bool IsReadOnly {
        get { return true; }
      }
      
      public override bool IsUnique {
        get { return base.IsUnique; }
        set { throw new NotSupportedException(A.PP.L(88478)); }
      }
      
      public override BaseOpening this[int index] {
        get { return base[index]; }
        set { throw new NotSupportedException(A.PP.L(88478)); }
      }
      
      public override int Add(BaseOpening value) {
        throw new NotSupportedException(A.PP.L(88478));
      }
      public override void AddRange(BaseOpeningList collection) {
        throw new NotSupportedException(A.PP.L(88478));
      }
      public override void AddRange(BaseOpening[] array) {
        throw new NotSupportedException(A.PP.L(88478));
      }
      public override void Clear() {
        throw new NotSupportedException(A.PP.L(88478));
      }
      public override object Clone() {
        // Clones the underlying data, then wraps the copy, so the clone stays read-only but no
        // longer follows the original list.
        return new ReadOnlyList(((BaseOpeningList)base.Clone())._data);
      }
      public override void Insert(int index, BaseOpening value) {
        throw new NotSupportedException(A.PP.L(88478));
      }

      public override void RemoveAt(int index) {
        throw new NotSupportedException(A.PP.L(88478));
      }
      public override void RemoveRange(int index, int count) {
        throw new NotSupportedException(A.PP.L(88478));
      }
      public override void Reverse() {
        throw new NotSupportedException(A.PP.L(88478));
      }
      public override void Reverse(int index, int count) {
        throw new NotSupportedException(A.PP.L(88478));
      }
      public override void Sort() {
        throw new NotSupportedException(A.PP.L(88478));
      }
      public override void Sort(IComparer comparer) {
        throw new NotSupportedException(A.PP.L(88478));
      }
      public override void Sort(int index, int count, IComparer comparer) {
        throw new NotSupportedException(A.PP.L(88478));
      }
      public override void TrimToSize() {
        throw new NotSupportedException(A.PP.L(88478));
      }
    }
    #endregion
  }
}
