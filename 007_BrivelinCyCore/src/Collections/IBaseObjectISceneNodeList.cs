using System.Collections;
using Brivelin.MeltaBex.Public;

namespace Brivelin.CyCore.Collections
{
   /// <summary>
   /// This collection holds BaseObjectISceneNodePair instances.
   /// This interface serves as a wrapper around ArrayList.
   /// Preferrable for clients, when only single TYPED access is required.
   /// </summary>

   public interface IBaseObjectISceneNodeList : IBaseObjectISceneNodeCollection
   {

    #region ---------- properties ----------

    /// <summary>
    /// Ordered list of pairs; the index runs from 0 to Count - 1.
    /// </summary>
    BaseObjectISceneNodePair  this[int index]  {get; set;}
    bool IsFixedSize {get;}
    bool IsReadOnly {get;}

    #endregion ----- properties -----

    #region ---------- methods ----------

    /// <summary>
    /// Returns the index of the pair just added.
    /// </summary>
    int  Add(BaseObjectISceneNodePair entry);
    void Clear();
    bool Contains(BaseObjectISceneNodePair entry);
    /// <summary>
    /// index may be equal to Count, which appends the pair.
    /// </summary>
    void Insert(int index, BaseObjectISceneNodePair entry);
    /// <summary>
    /// Returns -1 when the pair is absent.
    /// </summary>
    int  IndexOf(BaseObjectISceneNodePair entry);
    /// <summary>
    /// Removes the first matching pair.
    /// </summary>
    void Remove(BaseObjectISceneNodePair entry);
    /// <summary>
    /// Elements after index move down by one place.
    /// </summary>
    void RemoveAt(int index);

    #endregion ----- methods -----

  }

}
