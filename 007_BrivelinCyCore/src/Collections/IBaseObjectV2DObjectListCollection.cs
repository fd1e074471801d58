/*
 * Base collection contract for BaseObjectV2DObjectListPair entries, giving count, synchronization
 * members, array copy and a typed enumerator; the dictionary and list interfaces extend it.
 */
using Brivelin.CyCore.V2D;

namespace Brivelin.CyCore.Collections
{
   public interface IBaseObjectV2DObjectListCollection
   {

    #region ---------- properties ----------
    int   Count  {get;}
    bool  IsSynchronized {get;}
    object  SyncRoot {get;}
    #endregion ----- properties -----

    #region ---------- methods ----------
    void  CopyTo(BaseObjectV2DObjectListPair[] array, int arrayIndex);
    IBaseObjectV2DObjectListEnumerator GetEnumerator();
    #endregion ----- methods -----

  }

}
