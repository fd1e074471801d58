using System.Collections;

using Brivelin.CyCore;

namespace Brivelin.CyCore.Collections
{
   /// <summary>
   /// This collection only holds BaseProperties instances.
   /// This interface servest as a wrapper around ArrayList.
   /// Preferrable for clients, when only single TYPED access is required.
   /// </summary>

   public interface IBasePropertiesCollection
   {

    #region ---------- properties ----------

    /// <summary>
    /// Typed collection; the enumerator returns BaseProperties directly without a cast.
    /// </summary>
    int Count { get; }
    bool IsSynchronized { get; }
    /// <summary>
    /// Lock this object to make changes safe when the list is not synchronized.
    /// </summary>
    object  SyncRoot { get; }

    #endregion ----- properties -----

    #region ---------- methods ----------

    /// <summary>
    /// Needs Count free slots in the array from arrayIndex on.
    /// </summary>
    void CopyTo(BaseProperties[] array, int arrayIndex);
    IBasePropertiesEnumerator GetEnumerator();

    #endregion ----- methods -----


   }

}
