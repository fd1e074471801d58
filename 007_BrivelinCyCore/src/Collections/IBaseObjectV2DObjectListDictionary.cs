/*
 * Dictionary contract that maps BaseObject keys to V2DObjectList values. It offers indexer lookup
 * and replacement plus Add, Contains and Remove by key, and exposes Keys and Values as typed
 * collections. Entries are enumerated as pairs through the inherited GetEnumerator.
 */
using Brivelin.CyCore.V2D;

namespace Brivelin.CyCore.Collections
{
  /// <summary>
  /// Summary description for IBaseObjectV2DObjectListDictionary.
  /// </summary>
  public interface IBaseObjectV2DObjectListDictionary : IBaseObjectV2DObjectListCollection
  {

    #region ---------- properties ----------

    V2DObjectList this[BaseObject key] {get; set;}
    IBaseObjectCollection Keys {get;}
    IV2DObjectListCollection Values {get;}
    bool IsFixedSize {get;}
    bool IsReadOnly {get;}

    #endregion ----- properties -----


    #region ---------- methods ----------

    void  Add(BaseObject key, V2DObjectList value);
    void Clear();
    bool Contains(BaseObject key);
    void Remove(BaseObject key);

    #endregion ----- methods -----

  }

}
