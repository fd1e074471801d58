/*
 * Keeps a growable, array-backed list of Poly3Ex polygons with IList-style add, insert, remove,
 * search, sort and copy members, plus geometry queries over the whole set. All state lives in one
 * private Data object: the Items array, the Count of used slots and an optional uniqueness flag,
 * which is checked through IndexOf before each add, insert or indexed set. Growth always goes
 * through Data.EnsureCapacity and SetCapacity. Enumerators read that same Data and throw once
 * Count changes mid-walk. ReadOnly wraps the same Data in a subclass whose changing members throw,
 * so the wrapper still shows later changes made through the source list.
 */
namespace Brivelin.CyMath.Collections
{
   using System;
   using System.Security.Permissions;

   /// <summary>
   /// Slots from Count up to Items.Length are kept null by Clear, RemoveAt and RemoveRange, so
   /// removed polygons are not held by the array.
   /// </summary>
   [Serializable]
   public class Poly3ExList : IPoly3ExList {

      /// <summary>
      /// This Constructor is used to create the Read Only version using the Data Class.
      /// </summary>
      /// <param name="data">The protected Data Class to created the Read Only list from</param>
      private Poly3ExList(Data data) {
         // Wraps an existing Data without copying it, so the new list and the list that owns that
         // Data see the same items and count; only the read-only subclass reaches this
         // constructor.
         _data = data;
      }

      public Poly3ExList() {
         _data = new Data();
         // Starts with 16 empty slots, so the first 16 adds need no reallocation.
         _data.Items = new Brivelin.CyMath.Geo3D.Poly3Ex[Data._defaultCapacity];
      }

      public Poly3ExList(Int32 capacity) {
         if (capacity < 0)
            throw new ArgumentOutOfRangeException("capacity", capacity, "ArgumentOutOfRange_NeedNonNegNum");
         _data = new Data();
         // A capacity of 0 is allowed; the first Add then grows the array to the default 16
         // through EnsureCapacity.
         _data.Items = new Brivelin.CyMath.Geo3D.Poly3Ex[capacity];
      }

      public Poly3ExList(Poly3ExList collection) {
         if (collection == null)
            throw new ArgumentNullException("collection");
         _data = new Data();
         // Sized exactly to the source count; InsertRange then copies references, so both lists
         // hold the same polygon objects.
         _data.Items = new Brivelin.CyMath.Geo3D.Poly3Ex[collection.Count];
         InsertRange(collection._data.Items, collection.Count);
      }

      public Poly3ExList(Brivelin.CyMath.Geo3D.Poly3Ex[] array) {
         if (array == null)
            throw new ArgumentNullException("array");
         _data = new Data();
         _data.Items = new Brivelin.CyMath.Geo3D.Poly3Ex[array.Length];
         // Copies only the references from the array. Later changes to the array slots do not
         // affect this list, but changes to the polygons themselves do.
         InsertRange(array, array.Length);
      }

      public virtual Int32 Capacity {
         get {
            return _data.Items.Length;
         }

         set {
            // Shrinking below Count would drop live items, so that is rejected. Any value at or
            // above Count goes to SetCapacity, where 0 becomes 16 slots rather than an empty
            // array.
            if (value < _data.Count) {
               throw new ArgumentOutOfRangeException("value", value, "ArgumentOutOfRange_SmallCapacity");
            }
            _data.SetCapacity (value);
         }
      }

      public Int32 Count {
         get { return _data.Count; }
      }

      public virtual Boolean IsFixedSize {
         get { return false; }
      }

      public virtual Boolean IsReadOnly {
         get { return false; }
      }

      public Boolean IsSynchronized {
         get { return false; }
      }

      /// <summary>
      /// Turning the flag on scans the existing items first and leaves it off if a duplicate is
      /// found. Turning it off never checks anything, and setting the current value returns at
      /// once.
      /// </summary>
      public virtual Boolean IsUnique {
         get {
            return _data.IsUnique;
         }
         set {
            if (value == _data.IsUnique) {
               return;
            }
            if (value) {
               VerifyUnique();
            }
            _data.IsUnique = value;
         }
      }

      public virtual Brivelin.CyMath.Geo3D.Poly3Ex this [Int32 index] {
         get {
            if (index < 0)
               throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_NeedNonNegNum");
            if (index >= _data.Count)
               throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_Index");

            return _data.Items[index];
         }
         set {
            if (index < 0)
               throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_NeedNonNegNum");
            if (index >= _data.Count)
               throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_Index");
            // VerifyUnique with the index lets a slot be set to a value equal to the one already
            // there, because the only match IndexOf finds is that same slot.
            if (_data.IsUnique) {
               VerifyUnique(value, index);
            }

            _data.Items[index] = value;
         }
      }

      /// <summary>
      /// Lookup by plane: returns the first polygon whose first contour's plane normal NearEquals
      /// the argument, walking in list order. Null entries, polygons with no contours and contours
      /// with no plane are skipped. Returns null when nothing matches.
      /// </summary>
      public virtual Brivelin.CyMath.Geo3D.Poly3Ex this [Vector3 normal] {
         get {
            using (IPoly3ExEnumerator enumerator = GetEnumerator ()) {
               while (enumerator.MoveNext()) {
                  Geo3D.Poly3Ex poly3 = enumerator.Current;

                  if (poly3 != null)
                     if (poly3.ContourCount > 0) {
                        Plane plane = poly3.Contours [ 0 ].GetPolygonPlane ();

                        if (plane != (Plane) null && plane.Normal.NearEqual (normal)) {
                           return poly3;
                        }
                     }

               }
            }
            return null;
         }
      }

      /// <summary>
      /// The cast throws InvalidCastException for objects that are not Poly3Ex; a null value casts
      /// without error.
      /// </summary>
      object System.Collections.IList.this [Int32 index] {
         get {
            return this [index];
         }
         set {
            this [index] = (Brivelin.CyMath.Geo3D.Poly3Ex) value;
         }
      }

      public Object SyncRoot {
         // Returns the Data object. A read-only wrapper shares it, so locking on SyncRoot from
         // either list takes the same lock.
         get { return _data; }
      }

      /// <summary>
      /// Sums each polygon's own Area in list order; an empty list gives 0.
      /// </summary>
      public Double Area {
         get {
            Double area = 0;

            using (IPoly3ExEnumerator enumerator = GetEnumerator ()) {
               while (enumerator.MoveNext()) {
                  Brivelin.CyMath.Geo3D.Poly3Ex p = enumerator.Current;
                  area += p.Area;
               }
            }
            return area;
         }
      }

      /// <summary>
      /// Caller-owned value. The field is NonSerialized, and neither Clone nor Copy carries it
      /// over.
      /// </summary>
      public object Tag {
         get {
            return _tag;
         }
         set {
            _tag = value;
         }
      }

      /// <summary>
      /// Returns the index of the new item, since the post-increment yields the old Count. Example:
      /// with 3 items, the value goes to slot 3, Count becomes 4 and 3 is returned. When the array
      /// is full it roughly doubles first.
      /// </summary>
      public virtual Int32 Add(Brivelin.CyMath.Geo3D.Poly3Ex value) {
         if (_data.IsUnique) {
            VerifyUnique(value);
         }
         Int32 count = _data.Count;
         if (count == _data.Items.Length) {
            _data.EnsureCapacity(count + 1);
         }
         _data.Items[count] = value;
         return _data.Count++;
      }

      Int32 System.Collections.IList.Add(Object value) {
         return Add((Brivelin.CyMath.Geo3D.Poly3Ex) value);
      }

      public virtual void AddRange(Poly3ExList collection) {
         if (collection == null) {
            throw new ArgumentNullException("collection");
         }
         // Reads the source's internal array up to its Count, so unused tail slots are never
         // copied.
         InsertRange(collection._data.Items, collection.Count);
      }

      public virtual void AddRange(Brivelin.CyMath.Geo3D.Poly3Ex[] array) {
         if (array == null) {
            throw new ArgumentNullException("array");
         }
         InsertRange(array, array.Length);
      }

      /// <summary>
      /// Searches only the used slots, which must already be sorted by the same comparer. When the
      /// value is absent, the result is negative: the bitwise complement of the index where it
      /// would be inserted.
      /// </summary>
      public Int32 BinarySearch(Brivelin.CyMath.Geo3D.Poly3Ex value, System.Collections.IComparer comparer) {
         return Array.BinarySearch(_data.Items, 0, _data.Count, value, comparer);
      }

      public Int32 BinarySearch(Int32 index, Int32 count, Brivelin.CyMath.Geo3D.Poly3Ex value, System.Collections.IComparer comparer) {
         if (index < 0)
            throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_NeedNonNegNum");
         if (count < 0)
            throw new ArgumentOutOfRangeException("count", count, "ArgumentOutOfRange_NeedNonNegNum");
         // Example: with Count 5, index 3 and count 3 reach past the end (3 + 3 > 5), so the call
         // is rejected.
         if (index + count > _data.Count)
            throw new ArgumentException("Argument_InvalidOffLen");

         return Array.BinarySearch(_data.Items, index, count, value, comparer);
      }

      public virtual void Clear() {
         if (_data.Count > 0) {
            // Nulls only the used slots and keeps the array size, so Capacity is unchanged after
            // Clear.
            Array.Clear(_data.Items, 0, _data.Count);
            _data.Count = 0;
         }
      }

      /// <summary>
      /// Shallow copy: the new list holds the same polygon references and keeps the uniqueness
      /// flag. Compare Copy, which clones each polygon.
      /// </summary>
      public virtual Object Clone() {

         Poly3ExList poly3List = new Poly3ExList(_data.Count);
         Array.Copy(_data.Items, 0, poly3List._data.Items, 0, _data.Count);
         poly3List._data.Count = _data.Count;
         poly3List._data.IsUnique = _data.IsUnique;
         return poly3List;

      }

      public Boolean Contains(Brivelin.CyMath.Geo3D.Poly3Ex value) {
         return IndexOf(value) >= 0;
      }

      Boolean System.Collections.IList.Contains(Object value) {
         return Contains((Brivelin.CyMath.Geo3D.Poly3Ex) value);
      }

      /// <summary>
      /// Deep copy: each non-null polygon is cloned, and null slots stay null. The result's
      /// uniqueness flag is left at its default of false, whatever this list had.
      /// </summary>
      public Poly3ExList Copy() {
         Int32 count = _data.Count;
         Poly3ExList temp = new Poly3ExList(count);
         Brivelin.CyMath.Geo3D.Poly3Ex[] tempData = temp._data.Items;
         Brivelin.CyMath.Geo3D.Poly3Ex[] targetData = _data.Items;
         for (Int32 i = 0; i < count; i++) {
            if (targetData [ i ] != null)
               tempData [ i ] = (Brivelin.CyMath.Geo3D.Poly3Ex) targetData [ i ].Clone();
         }
         temp._data.Count = count;
         return temp;
      }

      public void CopyTo(Brivelin.CyMath.Geo3D.Poly3Ex[] array) {
         ((System.Collections.ICollection) this).CopyTo(array, 0);
      }

      public void CopyTo(Brivelin.CyMath.Geo3D.Poly3Ex[] array, Int32 arrayIndex) {
         ((System.Collections.ICollection) this).CopyTo(array, arrayIndex);
      }

      void System.Collections.ICollection.CopyTo(Array array, Int32 arrayIndex) {
         // Validation runs before Array.Copy, so a bad target throws here and nothing is written.
         _data.CheckTargetArray(array, arrayIndex);

         Array.Copy(_data.Items, 0, array, arrayIndex, _data.Count);
      }

      public IPoly3ExEnumerator GetEnumerator() {
         // The enumerator records the current Count. Adding or removing items before the walk ends
         // makes its next MoveNext throw.
         return new Enumerator(_data);
      }

      System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
         return (System.Collections.IEnumerator) GetEnumerator();
      }

      /// <summary>
      /// Null is matched by reference. Any other value is matched with its own Equals against each
      /// slot, so what counts as a match depends on Poly3Ex.Equals. Returns the first match, or -1
      /// when there is none.
      /// </summary>
      public Int32 IndexOf(Brivelin.CyMath.Geo3D.Poly3Ex value) {
         Int32 count = _data.Count;
         Brivelin.CyMath.Geo3D.Poly3Ex[] items = _data.Items;
         if (value == null) {
            for (Int32 i = 0; i < count; i++) {
               if (items[i] == null) {
                  return i;
               }
            }
            return -1;
         }

         for (Int32 i = 0; i < count; i++) {
            if (value.Equals(items[i])) {
               return i;
            }
         }

         return -1;
      }

      Int32 System.Collections.IList.IndexOf(Object value) {
         return IndexOf((Brivelin.CyMath.Geo3D.Poly3Ex) value);
      }

      public virtual void Insert(Int32 index, Brivelin.CyMath.Geo3D.Poly3Ex value) {
         Int32 count = _data.Count;
         if (index < 0)
            throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_NeedNonNegNum");
         // Index may equal Count, which appends at the end.
         if (index > count)
            throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_ListInsert");
         if (_data.IsUnique) {
            VerifyUnique(value);
         }
         if (count == _data.Items.Length) {
            _data.EnsureCapacity(count + 1);
         }
         // Shifts the tail one slot right before writing. Example: Count 4, insert at 1: slots 1
         // to 3 move to 2 to 4, then slot 1 takes the value.
         if (index < count) {
            Array.Copy(_data.Items, index, _data.Items, index + 1, count - index);
         }

         _data.Items[index] = value;
         _data.Count++;
      }

      void System.Collections.IList.Insert(Int32 index, Object value) {
         Insert(index, (Brivelin.CyMath.Geo3D.Poly3Ex) value);
      }

      public static Poly3ExList ReadOnly(Poly3ExList collection) {
         if (collection == null) {
            throw new ArgumentNullException("collection");
         }
         // The wrapper shares the source's Data instead of copying it, so later adds and removes
         // on the source show through the read-only list.
         return new ReadOnlyPoly3ExList(collection._data);
      }

      /// <summary>
      /// Removes only the first item IndexOf matches. A value that is not present is ignored
      /// without an exception.
      /// </summary>
      public void Remove(Brivelin.CyMath.Geo3D.Poly3Ex value) {
         Int32 i = IndexOf(value);
         if (i >= 0) {
            RemoveAt(i);
         }
      }

      void System.Collections.IList.Remove(Object value) {
         Remove((Brivelin.CyMath.Geo3D.Poly3Ex) value);
      }

      public virtual void RemoveAt(Int32 index) {
         if (index < 0)
            throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_NeedNonNegNum");
         if (index >= _data.Count)
            throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_Index");

         Int32 num;
         Brivelin.CyMath.Geo3D.Poly3Ex[] items;
         // Count drops first, so num is both the new count and the old last slot. Example: Count
         // 5, remove index 1: num is 4, slots 2 to 4 shift to 1 to 3, and slot 4 is nulled.
         num = --_data.Count;
         items = _data.Items;
         if (index < num) {
            Array.Copy(items, index + 1, items, index, num - index);
         }
         items[num] = null;
      }

      public virtual void RemoveRange(Int32 index, Int32 count) {
         if (index < 0)
            throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_NeedNonNegNum");
         if (count < 0)
            throw new ArgumentOutOfRangeException("count", count, "ArgumentOutOfRange_NeedNonNegNum");
         if (index + count > _data.Count)
            throw new ArgumentException("Argument_InvalidOffLen");
         
         if (count > 0) {
            // Example: Count 10, index 2, count 3: Count becomes 7, slots 5 to 9 move to 2 to 6,
            // then slots 7 to 9 are cleared.
            _data.Count -= count;
            if (index < _data.Count) {
               Array.Copy(_data.Items, index + count, _data.Items, index, _data.Count - index);
            }
            Array.Clear(_data.Items, _data.Count, count);
         }
      }

      public virtual void Reverse() {
         if (_data.Count > 1) {
            Array.Reverse(_data.Items, 0, _data.Count);
         }
      }

      public virtual void Reverse(Int32 index, Int32 count) {
         if (index < 0)
            throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_NeedNonNegNum");
         if (count < 0)
            throw new ArgumentOutOfRangeException("count", count, "ArgumentOutOfRange_NeedNonNegNum");
         if (index + count > _data.Count)
            throw new ArgumentException("Argument_InvalidOffLen");

         if (count > 1 && _data.Count > 1) {
            Array.Reverse(_data.Items, index, count);
         }
      }

      public virtual void Sort() {
         if (_data.Count > 1) {
            // Uses the default comparer, so Poly3Ex must be comparable, or Array.Sort throws
            // InvalidOperationException once it compares two items.
            Array.Sort<Brivelin.CyMath.Geo3D.Poly3Ex>(_data.Items, 0, _data.Count);
         }
      }

      public virtual void Sort(System.Collections.IComparer comparer) {
         if (_data.Count > 1) {
            Array.Sort(_data.Items, 0, _data.Count, comparer);
         }
      }
   
      public virtual void Sort(Int32 index, Int32 count, System.Collections.IComparer comparer) {
         if (index < 0)
            throw new ArgumentOutOfRangeException("index", index, "ArgumentOutOfRange_NeedNonNegNum");
         if (count < 0)
            throw new ArgumentOutOfRangeException("count", count, "ArgumentOutOfRange_NeedNonNegNum");
         if (index + count > _data.Count)
            throw new ArgumentException("Argument_InvalidOffLen");
         
         // A range of 0 or 1 item is already in order, so the sort is skipped.
         if (count > 1 && _data.Count > 1) {
            Array.Sort(_data.Items, index, count, comparer);
         }
      }

      public Brivelin.CyMath.Geo3D.Poly3Ex[] ToArray() {
         // Returns a new array of exactly Count length. It holds the same polygon references as
         // the list.
         Brivelin.CyMath.Geo3D.Poly3Ex[] array = new Brivelin.CyMath.Geo3D.Poly3Ex[_data.Count];
         Array.Copy(_data.Items, 0, array, 0, _data.Count);
         return array;
      }

      public virtual void TrimToSize() {
         // SetCapacity treats 0 as a request for 16 slots, so trimming an empty list leaves 16
         // slots rather than none.
         _data.SetCapacity(_data.Count);
      }

      /// <summary>
      /// Rotates each polygon in place. Any clone or read-only wrapper holding the same polygon
      /// objects sees the change.
      /// </summary>
      public void Rotate(Vector3 center, Vector3 axis, Double angle) {

         using (IPoly3ExEnumerator enumerator = GetEnumerator ()) {
            while (enumerator.MoveNext()) {
               Geo3D.Poly3Ex poly3 = enumerator.Current;

               poly3.Rotate (center, axis, angle);
            }
         }
      }

      /// <summary>
      /// Moves each polygon in place by the same offset, walking the list in order.
      /// </summary>
      public void Translate(Vector3 translation) {

         using (IPoly3ExEnumerator enumerator = GetEnumerator ()) {
            while (enumerator.MoveNext ()) {
               Geo3D.Poly3Ex poly3 = enumerator.Current;

               poly3.Translate (translation);
            }
         }
      }

      /// <summary>
      /// Builds a new list of 2D polygons, one per item, in the same order, each produced by that
      /// polygon's own Flatten for the given plane.
      /// </summary>
      public Poly2ExList Flatten(Util.PlaneType plane) {
         Poly2ExList list = new Poly2ExList ();
         
         using (IPoly3ExEnumerator enumerator = GetEnumerator ()) {
            while (enumerator.MoveNext ()) {
               Geo3D.Poly3Ex poly3 = enumerator.Current;

               Int32 index = list.Add (poly3.Flatten (plane));
            }
         }

         return list;
      }

      /// <summary>
      /// Sums the area of only the first contour of each polygon whose plane normal NearEquals the
      /// argument. When sumUpAllFaces is false, it stops after the first match and returns that
      /// area alone; 0 means no match.
      /// </summary>
      public Double GetArea(Vector3 normal, Boolean sumUpAllFaces) {
         Double area = 0;

         using (IPoly3ExEnumerator enumerator = GetEnumerator ()) {
            while (enumerator.MoveNext ()) {
               Geo3D.Poly3Ex poly3 = enumerator.Current;

               if (poly3.ContourCount > 0) {
                  Plane plane = poly3.Contours [ 0 ].GetPolygonPlane ();

                  if (plane != (Plane) null) {
                     if (plane.Normal.NearEqual (normal)) {
                        area += poly3.Contours [ 0 ].Area;
                        if (sumUpAllFaces == false)
                           break;
                     }
                  }
               }
            }
         }
         return area;
      }

      /// <summary>
      /// The hole and each polygon's first contour are converted to Poly2. The hole goes to the
      /// first polygon, in list order, for which h.IsInside(s) is true. Returns false, with nothing
      /// added, when no polygon qualifies.
      /// </summary>
      public virtual Boolean AddHole(Brivelin.CyMath.Geo3D.Poly3 hole) {
         Geo2D.Poly2 h = new Geo2D.Poly2 (hole);
         for (Int32 i = 0; i < _data.Count; i++) {
            Brivelin.CyMath.Geo3D.Poly3Ex poly3 = _data.Items [ i ];
            if (poly3 != null) {
               if (poly3.Contours.Count > 0) {

                  Geo2D.Poly2 s = new Geo2D.Poly2 (poly3.Contours [ 0 ]);

                  if (h.IsInside(s)) {
                     poly3.AddHole (hole);
                     return true;
                  }
               }
            }
         }

         return false;
      }

      /// <summary>
      /// Returns a new list of the same polygon references whose first-contour plane normal
      /// NearEquals the argument. The new list has no uniqueness flag set.
      /// </summary>
      public virtual Poly3ExList GetPolys(Vector3 normal) {
         Poly3ExList list = new Poly3ExList ();

         for (Int32 i = 0; i < _data.Count; i++) {
            Brivelin.CyMath.Geo3D.Poly3Ex poly3 = _data.Items [ i ];
            if (poly3 != null) {
               if (poly3.Contours.Count > 0) {
                  Plane plane = poly3.Contours [ 0 ].GetPolygonPlane ();

                  if (plane != (Plane) null) {
                     if (plane.Normal.NearEqual (normal)) {
                        Int32 index = list.Add (poly3);
                     }
                  }
               }
            }
         }

         return list;
      }

      public virtual Brivelin.CyMath.Geo3D.Poly3Ex GetLargestPoly() {
         Brivelin.CyMath.Geo3D.Poly3Ex largest = null;
         // Starting from Double.MinValue lets the first polygon win even when its area is 0 or
         // negative. Equal areas keep the earlier polygon, and an empty list returns null.
         Double area = Double.MinValue;

         using (IPoly3ExEnumerator enumerator = GetEnumerator ()) {
            while (enumerator.MoveNext ()) {
               Geo3D.Poly3Ex poly3 = enumerator.Current;
               Double a = poly3.Area;
               if (a > area) {
                  largest = poly3;
                  area = a;
               }
            }
         }
         return largest;
      }

      public Geo3D.BBox3 GetBBox() {
         // Starts from a box built with the two extreme doubles, then merges each non-null
         // polygon's box. An empty list returns that starting box unchanged.
         Geo3D.BBox3 bbox3 = new Geo3D.BBox3 (Double.MaxValue, Double.MinValue);

         using (IPoly3ExEnumerator enumerator = GetEnumerator ()) {
            while (enumerator.MoveNext ()) {
               Geo3D.Poly3Ex poly3 = enumerator.Current;

               if (poly3 != null) {
                  Geo3D.BBox3 bb = poly3.GetBBox ();
                  bbox3.AddBounds (bb);
               }
            }
         }
         return bbox3;
      }

      /// <summary>
      /// Shared by the array-based constructors and both AddRange overloads. The uniqueness checks
      /// finish before any copy, so a duplicate leaves the list unchanged.
      /// </summary>
      private void InsertRange(Brivelin.CyMath.Geo3D.Poly3Ex[] array, Int32 arrayCount) {
         
         if (arrayCount == 0) return;

         if (_data.IsUnique) {
            for (Int32 i = 0; i < arrayCount; i++) {
               // Checks each new value against the existing items, then against the earlier values
               // in this same batch. The nested loop catches duplicates within the batch, which
               // IndexOf cannot see.
               VerifyUnique(array[i]);
               for (Int32 j = 0; j < i; j++) {
                  if (array[i] == null ? array[j] == null : array[i].Equals(array[j])) {
                     throw new NotSupportedException("CollectionIsUnique");
                  }
               }
            }
         }

         if (_data.Count + arrayCount > _data.Items.Length) {
            // One growth step for the whole batch. Example: 16 slots full and 40 more items:
            // doubling gives 32, which is below 56, so the array becomes 56 slots.
            _data.EnsureCapacity(_data.Count + arrayCount);
         }
         Array.Copy(array, 0, _data.Items, _data.Count, arrayCount);
         _data.Count += arrayCount;
      }

      private void VerifyUnique() {
         Brivelin.CyMath.Geo3D.Poly3Ex[] items = _data.Items;
         // IndexOf returns the first equal slot, so a result below i means an earlier duplicate.
         // Example: [A, B, A] at i = 2 finds A at 0 and throws. Slot 0 needs no check of its own.
         for (Int32 i = _data.Count - 1; i > 0; i--) {
            if (IndexOf(items[i]) < i) {
               throw new InvalidOperationException("CollectionIsNotUnique");
            }
         }
      }

      /// <summary>
      /// Used before adding a new item: any existing equal item is a conflict, and that includes a
      /// second null.
      /// </summary>
      private void VerifyUnique(Brivelin.CyMath.Geo3D.Poly3Ex value) {
         if (IndexOf(value) >= 0) {
            throw new NotSupportedException("CollectionIsUnique");
         }
      }

      /// <summary>
      /// Used for indexed set, where the target slot's own current value must not count as a
      /// conflict.
      /// </summary>
      private void VerifyUnique(Brivelin.CyMath.Geo3D.Poly3Ex value, Int32 index) {
         Int32 i = IndexOf(value);
         if (i >= 0) {
            if (i != index) {
               throw new NotSupportedException("CollectionIsUnique");
            }
         }
      }

      /// <summary>
      /// Holds the whole list state in one object, so a read-only wrapper, enumerators and SyncRoot
      /// can all share it by reference.
      /// </summary>
      [Serializable, NineRays.Obfuscator.NotObfuscate]
      private sealed class Data {
         [NineRays.Obfuscator.NotObfuscate]
         public const Int32 _defaultCapacity = 16;
         [NineRays.Obfuscator.NotObfuscate]
         public Brivelin.CyMath.Geo3D.Poly3Ex[] Items;
         [NineRays.Obfuscator.NotObfuscate]
         public Int32 Count;
         [NineRays.Obfuscator.NotObfuscate]
         public Boolean IsUnique;

         public Data() { }

         public void CheckTargetArray (Array array, Int32 arrayIndex) {
            if (array == null)
               throw new ArgumentNullException ("array");
            if (array.Rank > 1)
               throw new ArgumentException ("Arg_RankMultiDimNotSupported", "array");
            // An empty copy to index 0 is allowed even into a zero-length array; the later bounds
            // checks would reject it.
            if (arrayIndex == 0 && Count == 0)
               return;
            if (arrayIndex < 0)
               throw new ArgumentOutOfRangeException ("arrayIndex", arrayIndex, "ArgumentOutOfRange_NeedNonNegNum");
            if (arrayIndex >= array.Length)
               throw new ArgumentException ("Argument_IndexOutOfArrayBounds", "arrayIndex");
            // Example: array length 5, arrayIndex 3, Count 3: only 2 slots remain, so this throws.
            if (Count > array.Length - arrayIndex)
               throw new ArgumentException ("Argument_InvalidOffLen", "array");
         }

         public void EnsureCapacity(Int32 min) {
            // Doubles the array, or uses 16 when it is empty, then raises that to min if it is
            // still short. Example: a full 16-slot array needing 17 grows to 32.
            Int32 num = (Items.Length == 0) ? Data._defaultCapacity : (Items.Length * 2);
            if (num < min) {
               num = min;
            }
            SetCapacity(num);
         }

         public void SetCapacity(Int32 value) {
            // Reallocating to the same size is skipped.
            if (value == Items.Length)
               return;
            if (value == 0) {
               Items = new Brivelin.CyMath.Geo3D.Poly3Ex[Data._defaultCapacity];
            } else {
               Brivelin.CyMath.Geo3D.Poly3Ex[] array = new Brivelin.CyMath.Geo3D.Poly3Ex[value];
               // Copies only the first Count items; the rest of the new array stays null.
               Array.Copy(Items, array, Count);
               Items = array;
            }
         }
      }

      /// <summary>
      /// Walks the shared Data. It only detects a change in Count, so replacing a slot through the
      /// indexer or reordering during a walk goes unnoticed.
      /// </summary>
      [Serializable]
      private sealed class Enumerator : IPoly3ExEnumerator, System.Collections.IEnumerator {

         private readonly Data _data;
         private Int32 _count;
         private Int32 _index;

         internal Enumerator(Data data) {
            _data = data;
            _count = data.Count;
            _index = -1;
         }

         public Brivelin.CyMath.Geo3D.Poly3Ex Current {
            get {
               // Checked against the live Count, so reading Current before the first MoveNext or
               // after the end throws.
               if (_index < 0 || _index >= _data.Count) {
                  throw new InvalidOperationException("InvalidOperation_EnumOpCantHappen");
               }
               return _data.Items[_index];
            }
         }

         Object System.Collections.IEnumerator.Current {
            get {
               return Current;
            }
         }

         public Boolean MoveNext() {
            if (_count != _data.Count) {
               throw new InvalidOperationException("InvalidOperation_EnumFailedVersion");
            }
            // Compares against the recorded count, so the walk ends at the length it had when it
            // started.
            return ++_index < _count;
         }

         public void Reset() {
            // Records the count again, so a walk that starts after Reset accepts changes made
            // before it.
            _count = _data.Count;
            _index = -1;
         }

         public void Dispose() { }
      }

      /// <summary>
      /// Every override that would change the list throws NotSupportedException, and reads go to
      /// the base over the shared Data. Remove is not overridden, but it calls RemoveAt, so it
      /// throws only when the value is found.
      /// </summary>
      private sealed class ReadOnlyPoly3ExList : Poly3ExList {

         public ReadOnlyPoly3ExList(Data data) : base(data) { }

         public override Int32 Capacity {
            get {
               return base.Capacity;
            }
            set {
               throw new NotSupportedException("NotSupported_ReadOnlyCollection");
            }
         }

         public override Boolean IsFixedSize {
            get { return true; }
         }

         public override Boolean IsReadOnly {
            get { return true; }
         }

         public override Boolean IsUnique {
            get {
               return base.IsUnique;
            }
            set {
               throw new NotSupportedException("NotSupported_ReadOnlyCollection");
            }
         }

         public override Brivelin.CyMath.Geo3D.Poly3Ex this [Int32 index] {
            get {
               return base [index];
            }
            set {
               throw new NotSupportedException("NotSupported_ReadOnlyCollection");
            }
         }

         public override Int32 Add(Brivelin.CyMath.Geo3D.Poly3Ex value) {
            throw new NotSupportedException("NotSupported_ReadOnlyCollection");
         }

         public override void AddRange(Poly3ExList collection) {
            throw new NotSupportedException("NotSupported_ReadOnlyCollection");
         }

         public override void AddRange(Brivelin.CyMath.Geo3D.Poly3Ex[] array) {
            throw new NotSupportedException("NotSupported_ReadOnlyCollection");
         }

         public override void Clear() {
            throw new NotSupportedException("NotSupported_ReadOnlyCollection");
         }

         public override Object Clone() {
            // The base Clone makes an independent shallow copy, which is then wrapped, so the
            // clone is read-only and no longer follows the source.
            return new ReadOnlyPoly3ExList(((Poly3ExList) base.Clone())._data);
         }

         public override void Insert(Int32 index, Brivelin.CyMath.Geo3D.Poly3Ex value) {
            throw new NotSupportedException("NotSupported_ReadOnlyCollection");
         }

         public override void RemoveAt(Int32 index) {
            throw new NotSupportedException("NotSupported_ReadOnlyCollection");
         }

         public override void RemoveRange(Int32 index, Int32 count) {
            throw new NotSupportedException("NotSupported_ReadOnlyCollection");
         }

         public override void Reverse() {
            throw new NotSupportedException("NotSupported_ReadOnlyCollection");
         }

         public override void Reverse(Int32 index, Int32 count) {
            throw new NotSupportedException("NotSupported_ReadOnlyCollection");
         }

         public override void Sort() {
            throw new NotSupportedException("NotSupported_ReadOnlyCollection");
         }

         public override void Sort(System.Collections.IComparer comparer) {
            throw new NotSupportedException("NotSupported_ReadOnlyCollection");
         }

         public override void Sort(Int32 index, Int32 count, System.Collections.IComparer comparer) {
            throw new NotSupportedException("NotSupported_ReadOnlyCollection");
         }

         public override void TrimToSize() {
            throw new NotSupportedException("NotSupported_ReadOnlyCollection");
         }
      }

      [NonSerialized]
      private Object _tag;
      /// <summary>
      /// Single state object. A read-only wrapper may hold the same instance, so changes made
      /// through this list show through it.
      /// </summary>
      [NineRays.Obfuscator.NotObfuscate]
      private readonly Data _data;
   }
}
