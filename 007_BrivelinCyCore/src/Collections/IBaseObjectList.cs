/*
 * Ordered, index-addressable list contract for BaseObject items that adds an indexer, insertion
 * and removal to IBaseObjectCollection's count, copy and enumeration. Its members match
 * IBaseObjectCollList one for one.
 */
namespace Brivelin.CyCore.Collections
{
   public interface IBaseObjectList : IBaseObjectCollection
   {

      #region ---------- properties ----------
      BaseObject this[int index] { get; set; }
      bool IsFixedSize { get; }
      bool IsReadOnly { get; }
      #endregion ----- properties -----


      #region ---------- methods ----------
      int Add(BaseObject value);
      void Clear();
      bool Contains(BaseObject value);
      int IndexOf(BaseObject value);
      void Insert(int index, BaseObject value);
      void Remove(BaseObject value);
      void RemoveAt(int index);
      #endregion ----- methods -----

   }

}
