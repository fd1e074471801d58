/*
 * Base collection contract for BaseObjectISceneNodePair entries, giving count, synchronization
 * members, array copy and a typed enumerator; the dictionary and list interfaces extend it.
 */
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Collections
{
   public interface IBaseObjectISceneNodeCollection
   {

    #region ---------- properties ----------
    int   Count  {get;}
    bool  IsSynchronized {get;}
    object  SyncRoot {get;}
    #endregion ----- properties -----

    #region ---------- methods ----------
    void  CopyTo(BaseObjectISceneNodePair[] array, int arrayIndex);
    IBaseObjectISceneNodeEnumerator GetEnumerator();
    #endregion ----- methods -----

  }

}
