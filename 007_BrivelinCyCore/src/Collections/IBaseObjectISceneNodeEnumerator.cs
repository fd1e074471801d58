/*
 * Enumerator over key and scene-node entries: Current and Entry are both typed as the pair, and
 * Key and Value give its parts.
 */
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Collections
{
   public interface IBaseObjectISceneNodeEnumerator
   {

    #region ---------- properties ----------

    BaseObjectISceneNodePair Current {get;}
    BaseObjectISceneNodePair Entry {get;}
    BaseObject   Key   {get;}
    ISceneNode Value {get;}

    #endregion ----- properties -----


    #region ---------- methods ----------

    bool  MoveNext();
    void  Reset();

    #endregion ----- methods -----

  }

}
