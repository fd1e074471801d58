using System.Collections;

namespace Brivelin.CyCore.Collections
{
	/// <summary>
	/// This collection only holds BaseObject instances.
	/// This interface serves as a wrapper around ArrayList.
	/// Preferrable for clients, when only single TYPED access is required.
	/// </summary>

	public interface IBaseObjectCollList : IBaseObjectCollection
	{

      #region ---------- properties ----------
		/// <summary>
		/// Mirrors the ArrayList-style contract on top of the typed collection.
		/// </summary>
		bool IsFixedSize { get; }
		bool IsReadOnly { get; }

      /// <summary>
      /// Index runs from 0 to Count - 1.
      /// </summary>
      BaseObject this[int index] { get; set; }
      #endregion ----- properties -----

      #region ---------- methods ----------
      /// <summary>
      /// Returns the index at which the object was stored.
      /// </summary>
      int Add(BaseObject value);
      void Clear();
      bool Contains(BaseObject value);
      /// <summary>
      /// Returns -1 when the object is not in the list.
      /// </summary>
      int IndexOf(BaseObject value);
      /// <summary>
      /// index may be equal to Count, which appends the object.
      /// </summary>
      void Insert(int index, BaseObject value);
      void Remove(BaseObject value);
      void RemoveAt(int index);
      #endregion ----- methods -----

   }

}
