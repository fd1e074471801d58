/*
 * Typed list of SolidObj on CollectionBase. Add returns the new item's index, and the indexer
 * casts each stored item back.
 */
namespace Brivelin.CyNcStruct.Solids
{
  using System;
  using System.Collections;

  /// <summary>
  /// Liste erzeugter Solids.
  /// </summary>
  public class SolidObjCollection : CollectionBase
  {
    public SolidObjCollection()
    {
    }

    public int Add(SolidObj obj)
    {
      return List.Add(obj);
    }

    public SolidObj this[int i]
    {
      get { return (SolidObj)List[i]; }
      set { List[i] = value; }
    }
  }
}
