/*
 * Holds the state that a WallSegmentList shares with its enumerators and read-only views: the
 * backing array, the number of live items and the uniqueness flag. Growth goes through
 * IncreaseCapacity, which picks a size and hands it to SetCapacity to reallocate.
 */
using System;
namespace Brivelin.CyAEC.Collections
{
  public partial class WallSegmentList
  {
    [Serializable]
    [NineRays.Obfuscator.NotObfuscate]
    sealed class Data
    {
      [NineRays.Obfuscator.NotObfuscate]
      public const Int32 DEFAULT_CAPACITY = 16;
      [NineRays.Obfuscator.NotObfuscate]
      public Brivelin.CyAEC.Elements.Wall.WallSegment[] Items;
      [NineRays.Obfuscator.NotObfuscate]
      public Int32 Count;
      [NineRays.Obfuscator.NotObfuscate]
      public Boolean IsUnique;

      public void VerifyRange(Array A, Int32 n)
      {
        if (A == null)
          throw new ArgumentNullException("array");
        if (A.Rank > 1)
          throw new ArgumentException("MUST_BE_ONE_DIMENSIONAL_ARRAY","array");

        // An empty copy to index 0 of any array, even one of length 0, returns before the index
        // check below, which would otherwise reject 0 >= 0.
        if (n == 0 && Count == 0)
          return;

        if (n < 0)
          throw new ArgumentOutOfRangeException("arrayIndex",n,KEYWORD_STRING.MUST_BE_NONNEGATIVE_VALUE);
        if (n >= A.Length)
          throw new ArgumentException("INVALID_OFFSET",KEYWORD_STRING.ARRAYINDEX);
        if (Count > A.Length - n)
          throw new ArgumentException("INVALID_OFFSET_TARGET",KEYWORD_STRING.ARRAY);
      }

      public void IncreaseCapacity(Int32 value)
      {
        // For example, 16 slots that need 17 grow to 32, while 4 slots that need 20 grow to 20
        // because doubling gives only 8.
        Int32 n = Items.Length == 0 ? DEFAULT_CAPACITY : Items.Length * 2;
        if (n < value)
          n = value;

        SetCapacity(n);
      }
      public void SetCapacity(Int32 value)
      {
        if (value == Items.Length)
          return;

        // Callers pass 0 only when Count is 0, so no items are lost; the array becomes 16 empty
        // slots instead of size zero.
        if (value == 0)
        {
          Items = new Brivelin.CyAEC.Elements.Wall.WallSegment[DEFAULT_CAPACITY];
          return;
        }

        var L = new Brivelin.CyAEC.Elements.Wall.WallSegment[value];
        // Only the live items are copied, and the new slots past Count start as null.
        Array.Copy(Items,L,Count);
        Items = L;
      }
    }
  }
}
