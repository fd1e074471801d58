/*
 * A read-only view shares the Data of the list it wraps, so it reflects changes made later through
 * that list. Each virtual mutator is overridden to throw NotSupportedException, and IList.Add and
 * IList.Insert forward to those overrides and fail the same way. Reading, searching, copying,
 * ToArray and enumeration run the base code unchanged, and Copy returns an ordinary writable list
 * of cloned segments.
 */
using System;
using System.Collections;
namespace Brivelin.CyAEC.Collections
{
  public partial class WallSegmentList
  {
    sealed class ReadOnlyList : WallSegmentList
    {
      /// <summary>
      /// Uses the base constructor that adopts data as it is, so no items are copied and the view
      /// stays tied to its source.
      /// </summary>
      public ReadOnlyList(Data data): base(data)
      {
      }

      public override Int32 Capacity
      {
        get{  return base.Capacity;}
        // Throws even when the value equals the current capacity or would only trim the array.
        set{  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      }

      /// <summary>
      /// Reporting a fixed size and read-only status lets IList consumers detect the restriction
      /// before they call a mutator.
      /// </summary>
      public override Boolean IsFixedSize
      {  get{  return true;}}
      public override Boolean IsReadOnly
      {  get{  return true;}}
      public override Boolean IsUnique
      {
        get{  return base.IsUnique;}
        // Even switching the flag on is refused, though that would only validate the items.
        set{  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      }

      public override Brivelin.CyAEC.Elements.Wall.WallSegment this[Int32 index]
      {
        get{  return base[index];}
        set{  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      }

      public override Int32 Add(Brivelin.CyAEC.Elements.Wall.WallSegment value)
      {  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      public override void AddRange(WallSegmentList collection)
      {  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      public override void AddRange(Brivelin.CyAEC.Elements.Wall.WallSegment[] array)
      {  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      public override void Clear()
      {  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      /// <summary>
      /// The base Clone copies the items into a new writable list, and its Data is then wrapped, so
      /// the result is read-only but no longer follows changes to the original list.
      /// </summary>
      public override Object Clone()
      {  return new ReadOnlyList(((WallSegmentList)base.Clone())._data);}
      public override void Insert(Int32 index, Brivelin.CyAEC.Elements.Wall.WallSegment value)
      {  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      /// <summary>
      /// The base Remove reaches this override only when the value is found, so removing a missing
      /// value through the view returns without an error.
      /// </summary>
      public override void RemoveAt(Int32 index)
      {  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      public override void RemoveRange(Int32 index, Int32 count)
      {  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      public override void Reverse()
      {  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      public override void Reverse(Int32 index, Int32 count)
      {  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      public override void Sort()
      {  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      public override void Sort(IComparer comparer)
      {  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      public override void Sort(Int32 index, Int32 count, IComparer comparer)
      {  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
      public override void TrimToSize()
      {  throw new NotSupportedException(Brivelin.Resources.CySys.CANNOT_MODIFY_COLLECTION);}
    }
  }
}
