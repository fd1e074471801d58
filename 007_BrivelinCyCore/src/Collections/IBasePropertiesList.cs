using System.Collections;
using Brivelin.CyCore;

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// This collection only holds BaseProperties instances.
	/// This interface servest as a wrapper around ArrayList.
	/// Preferrable for clients, when only single TYPED access is required.
	/// </summary>

	public interface IBasePropertiesList : IBasePropertiesCollection
	{

      #region ---------- properties ----------

		  bool IsFixedSize { get; }
		  bool IsReadOnly { get; }

      /// <summary>
      /// Index runs from 0 to Count - 1.
      /// </summary>
      BaseProperties this[int index] { get; set; }

      #endregion ----- properties -----

      #region ---------- methods ----------
      /// <summary>
      /// Returns the index at which the entry was stored.
      /// </summary>
      int Add(BaseProperties value);
      void Clear();
      bool Contains(BaseProperties value);
      /// <summary>
      /// Returns -1 when the entry is absent.
      /// </summary>
      int IndexOf(BaseProperties value);
      /// <summary>
      /// index may be equal to Count, which appends the entry.
      /// </summary>
      void Insert(int index, BaseProperties value);
      void Remove(BaseProperties value);
      /// <summary>
      /// Elements after index move down by one place.
      /// </summary>
      void RemoveAt(int index);
      #endregion ----- methods -----

   }

}
