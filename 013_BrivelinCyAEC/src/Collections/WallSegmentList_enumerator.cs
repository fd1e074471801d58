/*
 * Walks a list's items through the shared Data and saves the count at creation, so MoveNext throws
 * once items have been added or removed. Replacing an item in place leaves the count unchanged,
 * and this check does not see it.
 */
using System;
using System.Collections;
namespace Brivelin.CyAEC.Collections
{
  public partial class WallSegmentList
  {
    [Serializable]
    sealed class Enumerator : IWallSegmentEnumerator, IEnumerator
    {
      readonly Data _data;
      Int32 _count;
      Int32 _index;

      internal Enumerator(Data data)
      {
        _data = data;
        _count = data.Count;
        _index = -1;
      }

      public Brivelin.CyAEC.Elements.Wall.WallSegment Current
      {
        get
        {
          // Checks against the live Count, not the saved one, so after removals Current can throw
          // even before MoveNext notices the change.
          if (_index < 0 || _index >= _data.Count)
            throw new InvalidOperationException("MUST_BE_POSITIONED_ON_A_COLLECTION_ITEM");

          return _data.Items[_index];
        }
      }

      Object IEnumerator.Current
      {  get{  return Current;}}
      public Boolean MoveNext()
      {
        if (_count != _data.Count)
          throw new InvalidOperationException("COLLECTION_HAS_BEEN_MODIFIED");

        return ++_index < _count;
      }

      public void Reset()
      {
        // Re-reads the count, so an enumerator that was invalidated by a change can be used again
        // after Reset.
        _count = _data.Count;
        _index = -1;
      }
    }
  }
}
