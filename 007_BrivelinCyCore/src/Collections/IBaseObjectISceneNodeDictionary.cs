/*
 * Dictionary contract that maps BaseObject keys to ISceneNode values. It offers indexer lookup and
 * replacement plus Add, Contains and Remove by key, and exposes Keys and Values as typed
 * collections. Entries are enumerated as pairs through the inherited GetEnumerator.
 */
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Collections
{
  /// <summary>
  /// Summary description for IBaseObjectISceneNodeDictionary.
  /// </summary>
  public interface IBaseObjectISceneNodeDictionary : IBaseObjectISceneNodeCollection
  {

    #region ---------- properties ----------

    ISceneNode this[BaseObject key] {get; set;}
    IBaseObjectCollection Keys {get;}
    IISceneNodeCollection Values {get;}
    bool IsFixedSize {get;}
    bool IsReadOnly {get;}

    #endregion ----- properties -----


    #region ---------- methods ----------

    void  Add(BaseObject key, ISceneNode value);
    void Clear();
    bool Contains(BaseObject key);
    void Remove(BaseObject key);

    #endregion ----- methods -----

  }

}
