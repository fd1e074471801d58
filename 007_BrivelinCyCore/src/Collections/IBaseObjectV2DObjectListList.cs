using System.Collections;
using Brivelin.CyCore.V2D;

namespace Brivelin.CyCore.Collections
{
   /// <summary>
   /// This collection holds BaseObjectV2DObjectListPair instances.
   /// This interface serves as a wrapper around ArrayList.
   /// Preferrable for clients, when only single TYPED access is required.
   /// </summary>

   public interface IBaseObjectV2DObjectListList : IBaseObjectV2DObjectListCollection
   {

    #region ---------- properties ----------

    /// <summary>
    /// Ordered list of pairs; the index runs from 0 to Count - 1.
    /// </summary>
    BaseObjectV2DObjectListPair  this[int index]  {get; set;}
    bool IsFixedSize {get;}
    bool IsReadOnly {get;}

    #endregion ----- properties -----

    #region ---------- methods ----------

    /// <summary>
    /// Returns the index of the pair just added.
    /// </summary>
    int  Add(BaseObjectV2DObjectListPair entry);
    void Clear();
    bool Contains(BaseObjectV2DObjectListPair entry);
    /// <summary>
    /// index may be equal to Count, which appends the pair.
    /// </summary>
    void Insert(int index, BaseObjectV2DObjectListPair entry);
    /// <summary>
    /// Returns -1 when the pair is absent.
    /// </summary>
    int  IndexOf(BaseObjectV2DObjectListPair entry);
    /// <summary>
    /// Removes the first matching pair.
    /// </summary>
    void Remove(BaseObjectV2DObjectListPair entry);
    /// <summary>
    /// Elements after index move down by one place.
    /// </summary>
    void RemoveAt(int index);

    #endregion ----- methods -----

  }

}
