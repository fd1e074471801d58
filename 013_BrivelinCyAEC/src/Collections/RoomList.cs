namespace Brivelin.CyAEC.Collections {
   using System;
   using System.Collections;
   using Brivelin.CyCore;
   using Brivelin.PrilaZo;
   using Brivelin.CyAEC.Model;
   using NineRays.Obfuscator;
   /// <summary>
   /// A list of all BRoom.
   /// </summary>
   [Serializable()]
   public class RoomList : IRoomList, IRoomCollection, IList, ICollection, IEnumerable, ICloneable {
      //{{{ Constructors
      [NotObfuscateAttribute]
      private readonly Data _data;
      /// <summary>
      /// This constructor shares the given Data without copying it. Only FixedSizeList uses it, to
      /// build views.
      /// </summary>
      private RoomList(Data data) {
         this._data = data;
      }      
      public RoomList() {
         this._data=new Data();
         // The default constructor starts with DefaultCapacity (16) slots.
         this._data.Items=new BRoom[Data.DefaultCapacity];
      }      
      /// <summary>
      /// Initialize a new instance of the RoomList class that is empty and has the specified initial capacity.
      /// </summary>
      /// <param name="capacity">Capacity of the RoomList</param>
      public RoomList(int capacity) {
         // A capacity of zero is accepted here and gives a zero-length array. The first Add then
         // grows it to DefaultCapacity.
         if(capacity<0)
            throw new BaseArgumentOutOfRangeException(
            A.PP.L(56488)
            , capacity, A.PP.L(55977));
         this._data=new Data();
         this._data.Items=new BRoom[capacity];
      }            
      /// <summary>
      /// Initialize a new instance of the RoomList class that contains elements copied from the specified RoomList and has sufficient capacity to accommodate the number of elements copied.
      /// </summary>
      /// <param name="collection">The RoomList whose elements are copied to the new list.</param>
      public RoomList(RoomList collection) {
         if(collection==null)
            throw new BaseArgumentNullException(A.PP.L(56101));
         this._data=new Data();
         // The array is sized to exactly the source Count, so the following InsertRange needs no
         // growth.
         this._data.Items=new BRoom[collection.Count];
         // The source's own array is passed with its Count, so only live elements are copied.
         // IsUnique is false on a new list, so no duplicate check runs.
         this.InsertRange(collection._data.Items,collection.Count);
      }      
      /// <summary>
      /// Initialize a new instance of the RoomList class that contains elements copied from the specified array.
      /// </summary>
      /// <param name="array">The array whose elements are copied to the new list.</param>
      public RoomList(BRoom[] array) {
         if(array==null)
            throw new BaseArgumentNullException(A.PP.L(56122));
         this._data=new Data();
         this._data.Items=new BRoom[array.Length];
         this.InsertRange(array,array.Length);
      }      
      //}}}
      //{{{ Methods
      /// <summary>
      /// Reverses the contents of this RoomList.
      /// </summary>
      public virtual void Reverse() {
         if(this._data.Count>1) Array.Reverse(this._data.Items,0,this._data.Count);
      }
      /// <summary>
      /// Reverses the order of the elements in the specified range.
      /// </summary>
      /// <param name="index">The zero-based starting index of the range to reverse.</param>
      /// <param name="count">The number of elements in the range to reverse.</param>
      public virtual void Reverse(int index,int count) {
         if(index<0)
            throw new BaseArgumentOutOfRangeException(
            A.PP.L(55966)
            , index, A.PP.L(55977));
         if(count<0)
            throw new BaseArgumentOutOfRangeException(
            A.PP.L(56133)
            , count, A.PP.L(55977));
         // The range must end at or before Count. With Count 5, index 3 and count 2 is accepted,
         // while count 3 throws.
         if(index+count>this._data.Count)
            throw new ArgumentException(A.PP.L(56144));
         // A range of zero or one element is already in order, so the call is skipped.
         if(count>1 && this._data.Count>1) Array.Reverse(this._data.Items,index,count);
      }
      //}}}
      //{{{ IRoomList
      /// <summary>
      /// Returns an enumerator that iterates through the RoomList.
      /// </summary>
      /// <returns>An IEnumerator for the entire RoomList.</returns>
      public IRoomEnumerator GetEnumerator() {
         return new Enumerator(this._data);
      }
      IEnumerator IEnumerable.GetEnumerator() { return (IEnumerator)this.GetEnumerator(); }
      //}}}
      //{{{ ArrayList
      /// <summary>
      /// Gets or sets the number of elements that the RoomList can contain.
      /// </summary>
      /// <value>Capacity of the RoomList</value>
      public virtual int Capacity {
         get { return this._data.Items.Length; }
         set {
            // Capacity can never drop below Count, because live elements would be cut off.
            if(value<this._data.Count)
               throw new BaseArgumentOutOfRangeException(A.PP.L(55884),value,A.PP.L(55901));
            this._data.SetCapacity(value);
         }
      }
      /// <summary>
      /// Gets the number of elements actually contained in the RoomList.
      /// </summary>
      /// <value>Count of items in the RoomList (IList)</value>
      public int Count { get { return this._data.Count; } }
      /// <summary>
      /// Gets a value indicating whether the RoomList has a fixed size.
      /// </summary>
      public virtual bool IsFixedSize { get { return false; } }
      /// <summary>
      /// Gets a value indicating whether the RoomList is read-only.
      /// </summary>
      public virtual bool IsReadOnly { get { return false; } }
      /// <summary>
      /// Gets or sets a value indicating whether the RoomList refuses duplicate elements.
      /// </summary>
      public virtual bool IsUnique {
         get { return this._data.IsUnique; }
         set {
            // Switching uniqueness on first scans the existing elements and throws if any repeat,
            // leaving the flag unchanged. Switching it off needs no check.
            if(value==this._data.IsUnique) return;
            if(value) this.RaiseDuplicateIfExists();
            this._data.IsUnique=value;
         }
      }
      /// <summary>
      /// Gets or sets the element at the specified index.
      /// </summary>
      /// <param name="index">The zero-based index of the element to get or set.</param>
      /// <returns>An element of the RoomList.</returns>
      public virtual BRoom this[int index] {
         get {
            if(index<0)
               throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(55977));
            if(index>=this._data.Count)
               throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(56034));
            return this._data.Items[index];
         }
         set {
            if(index<0)
               throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(55977));
            if(index>=this._data.Count)
               throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(56034));
            // Uniqueness is checked before the slot is written, so a rejected value leaves the
            // list unchanged.
            if(this._data.IsUnique) RaiseDuplicateIfRoomExists(value,index);
            this._data.Items[index]=value;
         }
      }
      /// <summary>
      /// Gets or sets the element at the specified index.
      /// </summary>
      /// <param name="index">The zero-based index of the element to get or set.</param>
      /// <returns>An element of the RoomList.</returns>
      object System.Collections.IList.this[int index] {
         get {
            return this[index];
         }
         set {
            // A non-BRoom value throws InvalidCastException from the cast before any index check
            // runs.
            this[index]=(BRoom)value;
         }
      }
      /// <summary>
      /// Gets a value indicating whether access to the RoomList is synchronized (thread-safe).
      /// </summary>
      /// <value>Always false</value>
      public bool IsSynchronized { get { return false; } }
      /// <summary>
      /// Gets an object that can be used to synchronize access to the RoomList.
      /// </summary>
      /// <value>ICollection.SyncRoot</value>
      /// <seealso cref="System.Collections.ICollection.SyncRoot" />
      public object SyncRoot { get { return this._data; } }
      /// <summary>
      /// Adds an object to the end of the RoomList.
      /// </summary>
      /// <param name="value">
      /// The BRoom to be added to the end of the RoomList. The value can be null.
      /// </param>
      /// <returns>The RoomList index at which the value has been added.</returns>
      public virtual int Add(BRoom value) {
         // The duplicate check runs before growth, so a rejected Add changes neither Count nor
         // Capacity.
         if(this._data.IsUnique) RaiseDuplicateIfRoomExists(value);
         int count=this._data.Count;
         if(count==this._data.Items.Length) this._data.EnsureCapacity(count+1);
         this._data.Items[count]=value;
         // The post-increment returns the old Count, which is the index just written.
         return this._data.Count++;
      }
      int IList.Add(object value) { return this.Add((BRoom)value); }
      /// <summary>
      /// Adds the elements of another RoomList to the end of the RoomList.
      /// </summary>
      /// <param name="collection">The RoomList whose elements should be added to the end of the RoomList. The collection itself cannot be null, but it can contain elements that are null.</param>
      public virtual void AddRange(RoomList collection) {
         if(collection==null)
            throw new BaseArgumentNullException(A.PP.L(56101));
         this.InsertRange(collection._data.Items,collection.Count);
      }
      /// <summary>
      /// Adds the elements of a BRoom array to the end of the RoomList.
      /// </summary>
      /// <param name="array">The array of BRoom whose elements should be added to the end of the RoomList. The array itself cannot be null, but it can contain elements that are null.</param>
      public virtual void AddRange(BRoom[] array) {
         if(array==null)
            throw new BaseArgumentNullException(A.PP.L(56122));
         this.InsertRange(array,array.Length);
      }
      /// <summary>
      /// Searches the entire sorted RoomList for an element using the specified comparer and returns the zero-based index of the element.
      /// </summary>
      /// <param name="value">The BRoom to search for.</param>
      /// <param name="comparer">The IComparer implementation to use when comparing elements.</param>
      /// <returns>The zero-based index of value, if found; otherwise a negative number.</returns>
      public int BinarySearch(BRoom value,System.Collections.IComparer comparer) {
         // The search covers only the first Count slots, so null padding past Count is never
         // compared. The list must already be sorted with the same comparer.
         return Array.BinarySearch(this._data.Items, 0, this._data.Count, value, comparer);
      }
      /// <summary>
      /// Searches a range of elements in the sorted RoomList for an element using the specified comparer and returns the zero-based index of the element.
      /// </summary>
      /// <param name="index">The zero-based starting index of the range to search.</param>
      /// <param name="count">The length of the range to search.</param>
      /// <param name="value">The BRoom to search for.</param>
      /// <param name="comparer">The IComparer implementation to use when comparing elements.</param>
      /// <returns>The zero-based index of value, if found; otherwise a negative number.</returns>
      public int BinarySearch(int index,int count,BRoom value,System.Collections.IComparer comparer) {
         if(index<0)
            throw new BaseArgumentOutOfRangeException(
            A.PP.L(55966)
            , index, A.PP.L(55977));
         if(count<0)
            throw new BaseArgumentOutOfRangeException(
            A.PP.L(56133)
            , count, A.PP.L(55977));
         if(index+count>this._data.Count)
            throw new ArgumentException(A.PP.L(56144));
         return Array.BinarySearch(this._data.Items, index, count, value, comparer);
      }
      /// <summary>
      /// Removes all elements from the RoomList.
      /// </summary>
      public virtual void Clear() {
         if(this._data.Count==0) return;
         // Slots are cleared so the array releases its room references. Capacity is kept.
         Array.Clear(this._data.Items,0,this._data.Count);
         this._data.Count=0;
      }
      /// <summary>
      /// Creates a shallow copy of the RoomList.
      /// </summary>
      /// <returns>A shallow copy</returns>
      public virtual object Clone() {
         RoomList result=new RoomList(this._data.Count);
         // This is a shallow copy: both lists refer to the same BRoom objects.
         Array.Copy(this._data.Items,0,result._data.Items,0,this._data.Count);
         result._data.Count=this._data.Count;
         // The unique flag is copied too, so the clone enforces the same rule.
         result._data.IsUnique=this._data.IsUnique;
         return result;
      }
      /// <summary>
      /// Determines whether an element is in the RoomList.
      /// </summary>
      /// <param name="value">
      /// The BRoom to locate in the RoomList. The value can be null.
      /// </param>
      /// <returns>
      /// true if item is found in the RoomList; otherwise, false.
      /// </returns>
      public bool Contains(BRoom value) {
         return this.IndexOf(value)>=0;
      }
      bool IList.Contains(object value) { return this.Contains((BRoom)value); }

      /// <summary>
      /// Creates a shallow copy of the RoomList. The element of the RoomList are deeply copied
      /// </summary>
      /// <returns>A RoomList containing copies of the elements of the original RoomList.</returns>
      public RoomList Copy() {
         int roomCount=this._data.Count;
         RoomList result=new RoomList(roomCount);
         BRoom[] L=this._data.Items;
         BRoom[] M=result._data.Items;
         for(int i=0;i<roomCount;++i) {
            // Each non-null room is cloned. Null slots stay null. IsUnique is not carried over, so
            // the copy starts without the uniqueness rule.
            M[i]= (object)L[i]==null ? null : (BRoom)L[i].Clone();
         }
         result._data.Count=roomCount;
         return result;
      }
      /// <summary>
      /// Copies the entire RoomList to a compatible one-dimensional array, starting at the beginning of the target array.
      /// </summary>
      /// <param name="array">
      /// The one-dimensional Array that is the destination of the elements copied from RoomList. The Array must have zero-based indexing. 
      /// </param>
      public void CopyTo(BRoom[] array) { ((ICollection)this).CopyTo(array,0); }
      /// <summary>
      /// Copies the entire RoomList to a compatible one-dimensional array, starting at the specified index of the target array.
      /// </summary>
      /// <param name="array">The one-dimensional Array that is the destination of the elements copied from RoomList. The Array must have zero-based indexing. </param>
      /// <param name="arrayIndex">The zero-based index in array at which copying begins.</param>
      public void CopyTo(BRoom[] array,int arrayIndex) { ((ICollection)this).CopyTo(array,arrayIndex); }
      void ICollection.CopyTo(Array array,int arrayIndex) { 
         // The target is checked for rank and room before copying, so a failed check copies
         // nothing.
         this._data.CheckTargetArrayCapacity(array,arrayIndex);
         Array.Copy(this._data.Items, 0, array, arrayIndex, this._data.Count);
      }
      /// <summary>
      /// Searches for the specified BRoom and returns the zero-based index of the first occurrence within the entire RoomList.
      /// </summary>
      /// <param name="value">
      /// The BRoom to locate in the RoomList. The value can be null.
      /// </param>
      /// <returns>
      /// The zero-based index of the first occurrence of value in the RoomList, if found; otherwise, -1.
      /// </returns>
      public int IndexOf(BRoom value) {
         int roomCount=this._data.Count;
         BRoom[] L=this._data.Items;
         // Equality is reference identity. The casts to object bypass any == operator BRoom may
         // define, and nulls are matched only against null slots.
         if((object)value==null) {
            for(int i=0;i<roomCount;++i) {
               if((object)L[i]==null) return i;
            }
            return -1;
         }
         for(int i=0;i<roomCount;++i) {
            if((object)value==(object)L[i]) return i;
         }
         return -1;
      }
      int IList.IndexOf(object value) { return this.IndexOf((BRoom)value); }
      /// <summary>
      /// Inserts an element into the RoomList at the specified index.
      /// </summary>
      /// <param name="index">The zero-based index at which value should be inserted.</param>
      /// <param name="value">
      /// The BRoom to insert. The value can be null.
      /// </param>
      /// <exception cref="ArgumentOutOfRangeException"> index is less than zero index is greater than Count. </exception>
      public virtual void Insert(int index,BRoom value) {
         int count=this._data.Count;
         if(index<0)
            throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(55977));
         // Index may equal Count, which appends.
         if(index>count)
            throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(56231));
         if(this._data.IsUnique) this.RaiseDuplicateIfRoomExists(value);
         // Growth happens before the shift, so the slot at Count exists for the moved element.
         if(count==this._data.Items.Length) this._data.EnsureCapacity(count+1);
         if(index<count) {
            // Elements from index onward move up by one. Array.Copy handles the overlapping source
            // and destination correctly.
            Array.Copy(this._data.Items,index,this._data.Items,index+1,count-index);
         }
         this._data.Items[index]=value;
         ++this._data.Count;
      }
      void IList.Insert(int index,object value) { Insert(index,(BRoom)value); }
      /// <summary>
      /// Returns a read-only IList wrapper for the specified RoomList.
      /// </summary>
      /// <param name="collection">The RoomList to wrap.</param>
      /// <returns>A read-only RoomList wrapper around collection.</returns>
      public static RoomList ReadOnly(RoomList collection) {
         if(collection==null)
            throw new BaseArgumentNullException(A.PP.L(56101));
         // The wrapper shares the same Data object rather than a copy. Later changes made through
         // the original list show through it.
         return new FixedSizeList(collection._data);
      }
      /// <summary>
      /// Removes the first occurrence of a specific object from the RoomList.
      /// </summary>
      /// <param name="value">
      /// The BRoom to remove from the RoomList. The value can be null.
      /// </param>
      public void Remove(BRoom value) {
         // Only the first match is removed. A missing value is ignored without error.
         int index=this.IndexOf(value);
         if(index>=0) RemoveAt(index);
      }
      void IList.Remove(object value) { this.Remove((BRoom)value); }
      /// <summary>
      /// Removes the element at the specified index of the RoomList.
      /// </summary>
      /// <param name="index">The zero-based index of the element to remove.</param>
      public virtual void RemoveAt(int index) {
         if(index<0)
            throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(55977));
         if(index>=this._data.Count)
            throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(56034));
         // Count is reduced first, so count now indexes the last live slot, which becomes free
         // after the shift.
         int count=--this._data.Count;
         BRoom[] L=this._data.Items;
         if(index<count) Array.Copy(L, index+1, L, index, count-index);
         // The freed last slot is nulled so it no longer holds a reference.
         L[count]=null;
      }
      /// <summary>
      /// Removes a range of elements from the RoomList.
      /// </summary>
      /// <param name="index">The zero-based starting index of the range of elements to remove.</param>
      /// <param name="count">The number of elements to remove.</param>
      public virtual void RemoveRange(int index,int count) {
         if(index<0)
            throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(55977));
         if(count<0)
            throw new BaseArgumentOutOfRangeException(A.PP.L(56133),count,A.PP.L(55977));
         if(index+count>this._data.Count)
            throw new ArgumentException(A.PP.L(56144));
         // An empty range returns early, before any copying.
         if(count==0) return;
         this._data.Count-=count;
         // The tail after the removed range moves down. For Count 10, index 2 and count 3,
         // elements 5 to 9 move to 2 to 6.
         if(index<this._data.Count) Array.Copy(this._data.Items,index+count,this._data.Items,index,this._data.Count-index);
         // The count slots freed at the end are cleared to null.
         Array.Clear(this._data.Items, this._data.Count,count);
      }
      /// <summary>
      /// Sorts the elements in the entire RoomList using the default comparer.
      /// </summary>
      public virtual void Sort() { if(this._data.Count>1) Array.Sort(this._data.Items, 0, this._data.Count); }
      /// <summary>
      /// Sorts the elements in the entire RoomList using the specified comparer.
      /// </summary>
      /// <param name="comparer">The IComparer implementation to use when comparing elements.</param>
      public virtual void Sort(System.Collections.IComparer comparer) {
         if(this._data.Count>1) Array.Sort(this._data.Items, 0, this._data.Count, comparer);
      }
      /// <summary>
      /// Sorts the elements in a range of elements in RoomList using the specified comparer.
      /// </summary>
      /// <param name="index">The zero-based starting index of the range to sort.</param>
      /// <param name="count">The length of the range to sort.</param>
      /// <param name="comparer">The IComparer implementation to use when comparing elements.</param>
      public virtual void Sort(int index,int count,System.Collections.IComparer comparer) {
         if(index<0)
            throw new BaseArgumentOutOfRangeException(A.PP.L(55966),index,A.PP.L(55977));
         if(count<0)
            throw new BaseArgumentOutOfRangeException(A.PP.L(56133),count,A.PP.L(55977));
         if(index+count>this._data.Count)
            throw new ArgumentException(A.PP.L(56144));
         if(count>1 && this._data.Count>1) Array.Sort(this._data.Items,index,count,comparer);
      }
      /// <summary>
      /// Copies the RoomList to a new array.
      /// </summary>
      /// <returns>A BRoom array containing copies of the elements of the RoomList.</returns>
      public BRoom[] ToArray() {
         BRoom[] array=new BRoom[this._data.Count];
         // The new array is exact-size, with no null padding.
         Array.Copy(this._data.Items, array, this._data.Count);
         return array;
      }
      /// <summary>
      /// Sets the capacity to the actual number of elements in the RoomList, if that number is less than a threshold value.
      /// </summary>
      public virtual void TrimToSize() { this._data.SetCapacity(this._data.Count); }
      //}}}
      //{{{ Structure

      //{{{ Class Nested: Data
      [Serializable()]
      [NotObfuscateAttribute]
      sealed class Data {
         [NotObfuscateAttribute]
         public const int DefaultCapacity=16;
         [NotObfuscateAttribute]
         public BRoom[] Items;
         [NotObfuscateAttribute]
         public int Count;
         [NotObfuscateAttribute]
         public bool IsUnique;
         public Data() {}
         /// <summary>
         /// Checks if the target array "fits" with the RoomList
         /// </summary>
         /// <param name="array">target array that must have rank(i.e. dimension)=1</param>
         /// <param name="arrayIndex">Index the target array accepts elements(i.e. target.Items) from</param>
         public void CheckTargetArrayCapacity(Array array,int arrayIndex) {
            if(array==null)
               throw new BaseArgumentNullException(A.PP.L(56122));
            if(array.Rank>1)
               throw new ArgumentException(A.PP.L(88004),A.PP.L(56122));
            // An empty list may copy to index 0 of any one-dimensional array, including an empty
            // one.
            if(arrayIndex==0 && this.Count==0) return;
            if(arrayIndex<0)
               throw new BaseArgumentOutOfRangeException(A.PP.L(88077),arrayIndex,A.PP.L(55977));
            // Index must fall inside the array whenever something is copied.
            if(arrayIndex>=array.Length)
               throw new ArgumentException(A.PP.L(88098),A.PP.L(88077));
            // The elements must fit after arrayIndex. A 10-slot array at index 7 takes at most 3
            // elements.
            if(this.Count>array.Length-arrayIndex){
               throw new ArgumentException(A.PP.L(88179),A.PP.L(56122));
            }
         }
         public void EnsureCapacity(int desirableCapacity) {
            // Growth doubles the current length, so 16 becomes 32, then 64. A zero-length array
            // would double to zero, so it restarts at DefaultCapacity (16) instead.
            int newCapacity=this.Items.Length==0?DefaultCapacity:this.Items.Length*2 /*Items.Length==0 -> Items.Length*2 = 0*/;
            //Allocate more space if needed
            if(newCapacity<desirableCapacity) newCapacity=desirableCapacity;
            this.SetCapacity(newCapacity);
         }
         public void SetCapacity(int value) {
            // Setting the same length keeps the existing array, so no copy is made.
            if(value==this.Items.Length) return; //no need to change
            // A requested capacity of zero still allocates DefaultCapacity slots rather than an empty array,
            // so TrimToSize on an empty list leaves 16 slots.
            if(value==0) {
               this.Items=new BRoom[DefaultCapacity];
            } else {
               BRoom[] L=new BRoom[value];
               // Only the first Count slots are copied. Slots past Count are kept null by Clear,
               // RemoveAt and RemoveRange, so nothing is lost.
               Array.Copy(this.Items, L, this.Count);
               this.Items=L;
            }
         }
      }
      //}}}
      //{{{ Class Nested: Enumerator
      [Serializable()]
      sealed class Enumerator : IRoomEnumerator, IEnumerator {
         private readonly Data _data;
         private int _count;
         private int _index;
         internal Enumerator(Data data) {
            this._data=data;
            // The Count at creation is captured so later MoveNext calls can detect a change in
            // size.
            this._count=data.Count;
            this._index=-1;
         }
         public BRoom Current {
            get {
               // Current is valid only after MoveNext returned true and before the position runs
               // past Count.
               if(this._index <0 || this._index >= this._data.Count)
                  throw new InvalidOperationException(A.PP.L(88286));
               return this._data.Items[this._index];
            }
         }
         System.Object IEnumerator.Current { get {return this.Current;} }
         public bool MoveNext() {
            // Any Add, Insert or Remove changes Count, and the next MoveNext then throws. Changes
            // that keep Count the same, such as the indexer setter, Sort or Reverse, are not
            // detected.
            if(this._count != this._data.Count)
               throw new InvalidOperationException(A.PP.L(88371));
            // The index keeps advancing after the end, so Current throws once MoveNext has
            // returned false.
            return ++this._index < this._count;
         }
         public void Reset() {
            // Reset re-captures Count, so the enumerator can be reused after the list has changed.
            this._count=this._data.Count;
            this._index=-1;
         }
      }
      //}}}
      //{{{ Class Nested: FixedSizeList
      sealed class FixedSizeList : RoomList {
         /// <summary>
         /// Passing the existing Data makes this a view over the same storage.
         /// </summary>
         public FixedSizeList(Data data) : base (data) {}
         public override int Capacity {
            get { return base.Capacity; }
            // All mutating members throw NotSupportedException, so the shared Data can only change
            // through the original list.
            set { throw new NotSupportedException(A.PP.L(88478)); }
         }
         public override bool IsFixedSize { get { return true; } }
         public override bool IsReadOnly { get { return true; } }
         public override bool IsUnique {
            get { return base.IsUnique; }
            set { throw new NotSupportedException(A.PP.L(88478)); }
         }
         public override BRoom this[int index] {
            get { return base[index]; }
            set { throw new NotSupportedException(A.PP.L(88478)); }
         }
         public override int Add(BRoom value) { throw new NotSupportedException(A.PP.L(88478)); }
         public override void AddRange(RoomList collection) { throw new NotSupportedException(A.PP.L(88478)); }
         public override void AddRange(BRoom[] array) { throw new NotSupportedException(A.PP.L(88478)); }
         public override void Clear() { throw new NotSupportedException(A.PP.L(88478)); }
         public override object Clone() {
            // Cloning a read-only view yields a separate read-only list holding a copy of the
            // elements.
            return new FixedSizeList(((RoomList)base.Clone())._data);
         }
         public override void Insert(int index,BRoom value) { throw new NotSupportedException(A.PP.L(88478)); }
         public override void RemoveAt(int index) { throw new NotSupportedException(A.PP.L(88478)); }
         public override void RemoveRange(int index,int count) { throw new NotSupportedException(A.PP.L(88478)); }
         public override void Reverse() { throw new NotSupportedException(A.PP.L(88478)); }
         public override void Reverse(int index,int count) { throw new NotSupportedException(A.PP.L(88478)); }
         public override void Sort() { throw new NotSupportedException(A.PP.L(88478)); }
         public override void Sort(System.Collections.IComparer comparer) { throw new NotSupportedException(A.PP.L(88478)); }
         public override void Sort(int index,int count,System.Collections.IComparer comparer) { throw new NotSupportedException(A.PP.L(88478)); }
         public override void TrimToSize() { throw new NotSupportedException(A.PP.L(88478)); }
      }
      //}}}
      //{{{ Helpers
      void InsertRange(BRoom[] array,int arrayCount) {
         if(arrayCount==0) return;
         // Each room of the incoming array is checked against the current list and against the
         // rooms before it in the incoming array.
         if(this._data.IsUnique)
            for(int i=0;i<arrayCount;++i) {
               RaiseDuplicateIfRoomExists(array[i]);
               for(int j=0;j<i;++j) if((object)array[i]==(object)array[j]) throw new System.NotSupportedException(A.PP.L(56381));
            }
         // Capacity grows once for the whole batch instead of once per element.
         if(this._data.Count+arrayCount>this._data.Items.Length) this._data.EnsureCapacity(this._data.Count+arrayCount);
         // Elements are appended after Count, so "insert" here always means adding at the end.
         Array.Copy(array,0,this._data.Items,this._data.Count,arrayCount);
         this._data.Count+=arrayCount;
      }
      void RaiseDuplicateIfExists() {
         BRoom[] L=this._data.Items;
         // Scanning from the end, each element is checked for an earlier equal. Index 0 has
         // nothing before it, so the loop stops at 1. A list of n elements costs about n*n/2
         // comparisons.
         for(int i=this._data.Count-1;i>0;i--) {
            // IndexOf returns the first match, so a result below i means the same room, or a
            // second null, sits earlier.
            if(this.IndexOf(L[i])<i)
               throw new System.InvalidOperationException(A.PP.L(56290));
         }
      }
      /// <summary>
      /// Equality is reference identity through IndexOf, so two distinct rooms with the same
      /// contents are both accepted.
      /// </summary>
      void RaiseDuplicateIfRoomExists(BRoom value) {
         if(this.IndexOf(value)>=0)
            throw new System.NotSupportedException(A.PP.L(56381));
      }
      void RaiseDuplicateIfRoomExists(BRoom value,int indexToPositionAt) {
         // When a slot is overwritten, the room already stored at that slot does not count as a
         // duplicate. Assigning a room to its own index is allowed.
         int keyIndex=this.IndexOf(value);
         if(keyIndex>=0 && keyIndex!=indexToPositionAt)
            throw new System.NotSupportedException(A.PP.L(56381));
      }
      //}}}
      //}}}
   }
}
