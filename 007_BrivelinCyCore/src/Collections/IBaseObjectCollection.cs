using System.Collections;

namespace Brivelin.CyCore.Collections
{
    /// <summary>
    /// This collection only holds BaseObject instances.
    /// This interface servest as a wrapper around ArrayList.
    /// Preferrable for clients, when only single TYPED access is required.
    /// </summary>

	public interface IBaseObjectCollection
	{

      #region ---------- properties ----------

      /// <summary>
      /// Typed counterpart of ICollection; the enumerator returns BaseObject directly without a
      /// cast.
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
      void CopyTo(BaseObject[] array, int arrayIndex);
      IBaseObjectEnumerator GetEnumerator();

      #endregion ----- methods -----

	}

}
