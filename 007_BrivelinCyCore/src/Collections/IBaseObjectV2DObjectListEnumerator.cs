/*
 * Enumerator over key and V2DObjectList entries: Current and Entry are both typed as the pair, and
 * Key and Value give its parts.
 */
using Brivelin.CyCore.V2D;

namespace Brivelin.CyCore.Collections
{
   public interface IBaseObjectV2DObjectListEnumerator
   {

    #region ---------- properties ----------

    BaseObjectV2DObjectListPair Current {get;}
    BaseObjectV2DObjectListPair Entry {get;}
    BaseObject   Key   {get;}
    V2DObjectList Value {get;}

    #endregion ----- properties -----


    #region ---------- methods ----------

    bool  MoveNext();
    void  Reset();

    #endregion ----- methods -----

  }

}
